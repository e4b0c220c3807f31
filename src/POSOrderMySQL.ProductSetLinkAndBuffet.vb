' Builds MySQL statements that link order lines to their parent set or buffet order, find buffet
' orders and the zero-priced lines that belong to them, add missing links and discount rows at end
' of day, and copy discount and voucher data from a stored transaction into the front tables. Each
' method builds its SQL by joining its integer arguments and comma-separated ID strings into the
' text. It then passes the SQL to the supplied CDBUtil: List for reads and sqlExecute for writes,
' with the MySqlTransaction when one is given. Several methods use a Boolean flag to choose
' between a front table and its stored counterpart. Three of them read the optional
' BuffetProductDeptForLinkSetting table to limit results to the configured product departments. No
' state is kept between calls; the caller supplies the connection, the transaction and the ID
' lists.
Imports System.Data.SqlClient
Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl
Imports pRoMiSeUtil.pRoMiSeUtil
Imports POSDBSQLFront.POSUtilSQL

Partial Friend Class POSOrderMySQL

    ''' <summary>
    ''' Inserts one link row that ties order line newOrderID to its parent orderLinkID, with
    ''' commission prices, product group and set group number. AmountInFlexiblePerUnit is written
    ''' only when dtProductSetLinkField lists that column, so the same call works against schemas
    ''' with or without it. Returns the result of sqlExecute for the insert.
    ''' </summary>
    Public Shared Function AddNewProductSetLink(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal newOrderID As Integer, ByVal transID As Integer, ByVal transComID As Integer, ByVal productID As Integer, ByVal commPrice As Decimal, ByVal commPriceVAT As Decimal, ByVal pGroupID As Integer, ByVal setGroupNo As Integer, ByVal orderLinkID As Integer, ByVal amountInFlexPerUnit As Decimal, ByVal isFrontTable As Boolean, ByVal dtProductSetLinkField As DataTable) As Integer
        Dim strSQL As String
        Dim tableName As String
        Dim amountFieldName As String
        Dim amountInFlexPerUnitStr As String

        ' Both fragments begin with a comma, so they fit after SetGroupNo in the column list and
        ' after setGroupNo in the values list. When the column is absent, both become a single
        ' space and the statement has nine columns and nine values.
        If HasFieldInDataTable(dtProductSetLinkField, "AmountInFlexiblePerUnit") = True Then
            amountFieldName = ", AmountInFlexiblePerUnit "
            amountInFlexPerUnitStr = ", " & amountInFlexPerUnit
        Else
            amountFieldName = " "
            amountInFlexPerUnitStr = " "
        End If

        ' isFrontTable chooses the front link table; otherwise the row goes to
        ' OrderSpaProductSetLinkDetail.
        If isFrontTable = True Then
            tableName = "OrderProductSetLinkDetailFront"
        Else
            tableName = "OrderSpaProductSetLinkDetail"
        End If

        strSQL = "Insert INTO " & tableName & "(TransactionID, ComputerID, OrderDetailID, ProductID, " & _
                  " OrderLinkID, CommissionPrice, CommissionPriceVAT, PGroupID, SetGroupNo" & amountFieldName & ") Values(" & transID & _
                  ", " & transComID & ", " & newOrderID & " , " & _
                   productID & ", " & orderLinkID & ", " & commPrice & ", " & _
                                commPriceVAT & ", " & pGroupID & ", " & setGroupNo & amountInFlexPerUnitStr & ")"
        Return dbUtil.sqlExecute(strSQL, objCnn, objTrans)
    End Function

    ''' <summary>
    ''' Returns the link rows whose OrderLinkID is the given parent order within one transaction.
    ''' With isTempTable it reads every column of the front link table as stored. Otherwise it
    ''' unions the spa set-link rows with OrderProductLinkDetail rows, and the latter get zero
    ''' commission prices. Both kinds of child lines come back in one result ordered by
    ''' OrderDetailID.
    ''' </summary>
    Public Shared Function GetOrderProductSetLinkFromOrderLink(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal orderLinkID As Integer, ByVal transID As Integer, ByVal transComID As Integer, ByVal isTempTable As Boolean, ByVal dtProductSetLinkField As DataTable) As DataTable
        Dim strSQL As String
        Dim amountFieldName As String

        ' When the column is missing, the non-front query returns a constant 1 under the same
        ' name, so callers can always read AmountInFlexiblePerUnit from it. The front query uses
        ' Select * and ignores this fragment.
        If HasFieldInDataTable(dtProductSetLinkField, "AmountInFlexiblePerUnit") = True Then
            amountFieldName = ", AmountInFlexiblePerUnit "
        Else
            amountFieldName = ", 1 as AmountInFlexiblePerUnit "
        End If

        If isTempTable = True Then
            strSQL = "Select * From OrderProductSetLinkDetailFront Where TransactionID = " & transID & _
                        " AND ComputerID = " & transComID & " AND OrderLinkID = " & orderLinkID
        Else
            ' UNION removes rows that match in every selected column across both parts. A spa link
            ' row with zero commission can therefore merge with an identical plain link row.
            strSQL = "Select TransactionID, ComputerID, OrderDetailID, ProductID, OrderLinkID, CommissionPrice, CommissionPriceVAT,  PGroupID, SetGroupNo " & amountFieldName & _
                      "From OrderSpaProductSetLinkDetail Where TransactionID = " & transID & _
                       " AND ComputerID = " & transComID & " AND OrderLinkID = " & orderLinkID & _
                        " UNION Select TransactionID, ComputerID, OrderDetailID, ProductID, OrderLinkID, 0 as CommissionPrice, 0 as CommissionPriceVAT,  PGroupID, SetGroupNo " & amountFieldName & _
                         "From OrderProductLinkDetail Where TransactionID = " & transID & _
                         " AND ComputerID = " & transComID & " AND OrderLinkID = " & orderLinkID & _
                         " Order By OrderDetailID "
        End If

        Return dbUtil.List(strSQL, objCnn, objTrans)
    End Function

    Public Shared Function DeleteOrderInProductSetLink(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal transID As Integer, ByVal transComID As Integer, ByVal groupOfOrderID As String) As Integer
        Dim strSQL As String
        strSQL = "Delete From OrderProductSetLinkDetailFront Where TransactionID = " & transID & _
                         " AND ComputerID = " & transComID & " AND OrderDetailID IN (" & groupOfOrderID & ") "
        Return dbUtil.sqlExecute(strSQL, objCnn, objTrans)
    End Function

    ''' <summary>
    ''' Returns the lowest OrderDetailID among the transaction's lines whose product is listed as
    ''' ProductBuffetID in ProductBuffetSetting and whose status is new, printed or
    ''' quantity-changed. Returns 0 when no line matches. Because only the first row of the
    ''' ascending result is read, the earliest of several buffet lines is taken as the buffet order.
    ''' </summary>
    Public Shared Function GetBuffetOrderIDForPaidTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal isFrontTable As Boolean) As Integer
        Dim dt As DataTable
        Dim strSQL As String
        Dim tableName As String

        If isFrontTable = True Then
            tableName = "OrderDetailFront"
        Else
            tableName = "OrderDetail"
        End If

        ' Each enum member is converted with CDbl before being joined in, so the IN list contains
        ' its numeric value.
        strSQL = "Select od.OrderDetailID From " & tableName & " od, ProductBuffetSetting p Where od.TransactionID = " & transID & _
                  " AND od.ComputerID = " & transComID & " AND od.ProductID = p.ProductBuffetID AND " & _
                  " od.OrderStatusID IN (" & CDbl(SIMConst.OrderStatusEnum.eNew) & ", " & CDbl(SIMConst.OrderStatusEnum.ePrinted) & "," & CDbl(SIMConst.OrderStatusEnum.eChangeQty) & _
                  ") Order By OrderDetailID "
        dt = dbUtil.List(strSQL, objCnn)
        If dt.Rows.Count = 0 Then
            Return 0
        Else
            Return dt.Rows(0)("OrderDetailID")
        End If

    End Function

    ''' <summary>
    ''' Finds zero-priced, active front lines of the transaction that are not buffet type and whose
    ''' OrderDetailID is not yet in OrderDetail for that transaction. These are the candidates to
    ''' link under a buffet order. When department settings exist, only lines in those departments
    ''' are returned. Each row is the front order line plus its product's ProductDeptID.
    ''' </summary>
    Public Shared Function GetOrderForAddLinkToBuffetOrdeForPaidTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As DataTable
        Dim dt As DataTable
        Dim strSQL As String
        Dim orderIDNotInGroup As String
        Dim i As Integer
        Dim productDeptGroup As String

        ' Collects the IDs already saved in OrderDetail, so the final query can exclude them.
        strSQL = "Select OrderDetailID From OrderDetail Where TransactionID = " & transID & " AND ComputerID = " & _
                 transComID

        dt = dbUtil.List(strSQL, objCnn)
        orderIDNotInGroup = ""
        For i = 0 To dt.Rows.Count - 1
            orderIDNotInGroup = orderIDNotInGroup & dt.Rows(i)("OrderDetailID") & ", "
        Next
        ' With IDs 3 and 7 the loop builds "3, 7, ", and Mid drops the last two characters to give
        ' "3, 7". With no rows the list becomes "-1", which keeps the NOT IN clause valid.
        If orderIDNotInGroup = "" Then
            orderIDNotInGroup = "-1"
        Else
            orderIDNotInGroup = Mid(orderIDNotInGroup, 1, Len(orderIDNotInGroup) - 2)
        End If

        productDeptGroup = ""
        ' If the settings table is absent, or present but empty, productDeptGroup stays "" and no
        ' department condition is added later.
        If IsTableExist(dbUtil, objCnn, "BuffetProductDeptForLinkSetting") = True Then


            strSQL = "Select ProductDeptID From BuffetProductDeptForLinkSetting "
            dt = dbUtil.List(strSQL, objCnn)
            For i = 0 To dt.Rows.Count - 1
                productDeptGroup = productDeptGroup & dt.Rows(i)("ProductDeptID") & ", "
            Next
            If productDeptGroup <> "" Then
                productDeptGroup = Mid(productDeptGroup, 1, Len(productDeptGroup) - 2)
            End If
        End If

        ' The comma join with Products works as an inner join on ProductID, so a line whose
        ' product is not in Products is not returned.
        strSQL = "Select od.*, p.ProductDeptID From OrderDetailFront od, Products p Where od.TransactionID = " & transID & _
                  " AND od.ComputerID = " & transComID & " AND " & _
                  " od.OrderStatusID IN (" & CDbl(SIMConst.OrderStatusEnum.eNew) & ", " & CDbl(SIMConst.OrderStatusEnum.ePrinted) & "," & CDbl(SIMConst.OrderStatusEnum.eChangeQty) & _
                  ") AND " & _
                  " od.ProductSetType <> " & CDbl(SIMConst.ProductSetTypeEnum.eBuffet) & " AND od.ProductID = p.ProductID AND " & _
                  " od.OrderDetailID NOT IN (" & orderIDNotInGroup & ") AND od.Price = 0 "

        If productDeptGroup <> "" Then
            strSQL = strSQL & " AND p.ProductDeptID IN (" & productDeptGroup & ") "
        End If

        strSQL = strSQL & " Order By OrderDetailID "

        Return dbUtil.List(strSQL, objCnn)

    End Function

    ''' <summary>
    ''' Returns the zero-priced, active front lines that are already buffet type and are linked to
    ''' buffetOrderID through OrderProductSetLinkDetailFront. The optional department filter applies
    ''' the same way as in the add query. It mirrors
    ''' GetOrderForAddLinkToBuffetOrdeForPaidTransaction: that method finds unmarked lines, while
    ''' this one finds the lines already attached to the buffet order.
    ''' </summary>
    Public Shared Function GetOrderForResetLinkBuffetOrderForPaidTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal buffetOrderID As Integer) As DataTable
        Dim dt As DataTable
        Dim strSQL As String
        Dim i As Integer
        Dim productDeptGroup As String

        productDeptGroup = ""
        If IsTableExist(dbUtil, objCnn, "BuffetProductDeptForLinkSetting") = True Then


            strSQL = "Select ProductDeptID From BuffetProductDeptForLinkSetting "
            dt = dbUtil.List(strSQL, objCnn)
            For i = 0 To dt.Rows.Count - 1
                productDeptGroup = productDeptGroup & dt.Rows(i)("ProductDeptID") & ", "
            Next
            If productDeptGroup <> "" Then
                productDeptGroup = Mid(productDeptGroup, 1, Len(productDeptGroup) - 2)
            End If
        End If

        ' The join with the link table returns a line once for each matching link row with this
        ' OrderLinkID.
        strSQL = "Select od.*, p.ProductDeptID From OrderDetailFront od, Products p, OrderProductSetLinkDetailFront op Where od.TransactionID = " & transID & _
                  " AND od.ComputerID = " & transComID & " AND " & _
                  " od.OrderStatusID IN (" & CDbl(SIMConst.OrderStatusEnum.eNew) & ", " & CDbl(SIMConst.OrderStatusEnum.ePrinted) & "," & CDbl(SIMConst.OrderStatusEnum.eChangeQty) & _
                  ") AND " & _
                  " od.ProductSetType = " & CDbl(SIMConst.ProductSetTypeEnum.eBuffet) & " AND od.ProductID = p.ProductID AND " & _
                  " od.Price = 0 AND od.TransactionID = op.TransactionID AND od.ComputerID = op.ComputerID AND " & _
                  "od.OrderDetailID = op.OrderDetailID AND " & _
                  " op.OrderLinkID = " & buffetOrderID

        If productDeptGroup <> "" Then
            strSQL = strSQL & " AND p.ProductDeptID IN (" & productDeptGroup & ") "
        End If

        strSQL = strSQL & " Order By OrderDetailID "

        Return dbUtil.List(strSQL, objCnn)

    End Function

    ''' <summary>
    ''' Sets ProductSetType on the listed front lines of one transaction within objTrans. An empty
    ''' orderID returns 0 without touching the database, so "IN ()" is never built. Otherwise
    ''' orderID must be a comma-separated list of IDs.
    ''' </summary>
    Public Shared Function SetProductSetTypeForAddLinkToBuffetOrderForPaidTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection,
                                                                                      ByVal objTrans As MySqlTransaction, ByVal transID As Integer,
                                                                                      ByVal transComID As Integer, ByVal orderID As String, ByVal setToProductType As Integer) As Integer
        Dim strSQL As String

        If orderID = "" Then
            Return 0
        End If

        strSQL = "Update OrderDetailFront Set ProductSetType = " & setToProductType & " Where TransactionID = " & _
                 transID & " AND ComputerID = " & transComID & " AND OrderDetailID IN (" & orderID & ") "

        Return dbUtil.sqlExecute(strSQL, objCnn, objTrans)

    End Function

    ''' <summary>
    ''' Runs an end-of-day check over every paid transaction of the shop on saleDate. Returns the
    ''' active, zero-priced lines that fall in two groups: non-buffet lines with no spa set-link
    ''' row, and buffet lines still in new status. Rows carry the sale date, product department and
    ''' OrderLinkID, which is null for the first group. They are sorted by date, computer,
    ''' transaction and line.
    ''' </summary>
    Public Shared Function ListMissingBuffetLinkOrNotSubmitOrderAtEndDay(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal shopID As Integer, ByVal saleDate As String) As DataTable
        Dim dt As DataTable
        Dim strSQL As String
        Dim i As Integer
        Dim productDeptGroup As String


        productDeptGroup = ""
        If IsTableExist(dbUtil, objCnn, "BuffetProductDeptForLinkSetting") = True Then


            strSQL = "Select ProductDeptID From BuffetProductDeptForLinkSetting "
            dt = dbUtil.List(strSQL, objCnn)
            For i = 0 To dt.Rows.Count - 1
                productDeptGroup = productDeptGroup & dt.Rows(i)("ProductDeptID") & ", "
            Next
            If productDeptGroup <> "" Then
                productDeptGroup = Mid(productDeptGroup, 1, Len(productDeptGroup) - 2)
            End If
        End If

        ' saleDate is joined in without quotes, so the caller must pass it already formed as an
        ' SQL value. The LEFT OUTER JOIN combined with osp.OrderDetailID IS NULL selects the lines
        ' that have no link row. The OR is in parentheses, so the department condition added later
        ' applies to both branches.
        strSQL = "Select ot.SaleDate, od.*, p.ProductDeptID, osp.OrderLinkID From OrderTransaction ot INNER JOIN OrderDetail od ON ot.TransactionID " & _
                  "= od.TransactionID AND ot.ComputerID = od.ComputerID " & _
                  " INNER JOIN Products p ON od.ProductID = p.ProductID " & _
                  " LEFT OUTER JOIN OrderSpaProductSetLinkDetail osp ON od.TransactionID = osp.TransactionID AND " & _
                  "od.ComputerID = osp.ComputerID AND " & _
                  " od.OrderDetailID = osp.OrderDetailID Where ot.SaleDate = " & saleDate & _
                  " AND ot.ShopID = " & shopID & " AND ot.TransactionStatusID = " & CDbl(SIMConst.TransactionStatusEnum.ePaid) & " AND " & _
                  " od.OrderStatusID IN (" & CDbl(SIMConst.OrderStatusEnum.eNew) & ", " & CDbl(SIMConst.OrderStatusEnum.ePrinted) & "," & CDbl(SIMConst.OrderStatusEnum.eChangeQty) & _
                  ") AND " & _
                  " od.Price = 0 AND ((od.ProductSettype <> " & CDbl(SIMConst.ProductSetTypeEnum.eBuffet) & " AND osp.OrderDetailID IS NULL) " & _
                  " OR (od.ProductSetType = " & CDbl(SIMConst.ProductSetTypeEnum.eBuffet) & " AND od.OrderStatusID = " & CDbl(SIMConst.OrderStatusEnum.eNew) & ")) "

        If productDeptGroup <> "" Then
            strSQL = strSQL & " AND p.ProductDeptID IN (" & productDeptGroup & ") "
        End If

        strSQL = strSQL & " Order By ot.SaleDate, od.ComputerID, od.TransactionID, od.OrderDetailID "

        Return dbUtil.List(strSQL, objCnn)

    End Function

    ''' <summary>
    ''' Works like SetProductSetTypeForAddLinkToBuffetOrderForPaidTransaction, but updates the
    ''' stored OrderDetail table and also sets OrderStatusID. An empty orderID returns 0 and no
    ''' statement runs.
    ''' </summary>
    Public Shared Function SetProductSetTypeAndOrderStatusForAddLinkToBuffetOrder(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                                                  ByVal objTrans As MySqlTransaction, _
                                                                                  ByVal transID As Integer, ByVal transComID As Integer, _
                                                                                  ByVal orderID As String, ByVal setToProductType As Integer, ByVal orderStatusID As Integer) As Integer
        Dim strSQL As String

        If orderID = "" Then
            Return 0
        End If

        strSQL = "Update OrderDetail Set ProductSetType = " & setToProductType & ", " & _
                 "OrderStatusID = " & orderStatusID & " Where TransactionID = " & transID & " AND ComputerID = " & transComID & _
                 " AND OrderDetailID IN (" & orderID & ") "

        Return dbUtil.sqlExecute(strSQL, objCnn, objTrans)

    End Function

    ''' <summary>
    ''' For every paid transaction of the shop on saleDate, inserts an OrderDiscountDetail row for
    ''' each active, zero-priced line of set type none or buffet that has none yet. All discount
    ''' columns are 0. Prices are Price*Amount and RetailPrice*Amount, so with Price 0 the sale and
    ''' total prices are 0, while retail 150 and amount 2 gives TotalRetailPrice 300. The LEFT JOIN
    ''' with the IS NULL check skips lines that already have a row, so repeating the call adds
    ''' nothing for them. saleDate follows the same unquoted rule as above.
    ''' </summary>
    Public Shared Function InsertMissingOrderDiscountDetailForBuffetOrderAtEndDay(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal shopID As Integer, ByVal saleDate As String) As Integer
        Dim strSQL As String

        strSQL = "Insert INTO OrderDiscountDetail( OrderDetailID, TransactionID, ComputerID, MemberDiscount,  " & _
                  "StaffDiscount, CouponDiscount, OtherPercentDiscount, VoucherDiscount, PricePromotionDiscount, EachProductOtherDiscount,  " & _
                  "SalePrice, TotalPrice, TotalRetailPrice, FoodID) " & _
                  "Select od.OrderDetailID, od.TransactionID, od.ComputerID, 0, 0, 0, 0, 0, 0, 0, (od.Price * od.Amount) as SalePrice,  " & _
                  " (od.Price * od.Amount) as TotalPrice,  (od.RetailPrice * od.Amount) as TotalRetailPrice, od.ProductID " & _
                  "From OrderTransaction ot INNER JOIN OrderDetail od ON ot.TransactionID " & _
                  "= od.TransactionID AND ot.ComputerID = od.ComputerID  LEFT OUTER JOIN OrderDiscountDetail odd ON od.TransactionID = " & _
                  "odd.TransactionID AND " & _
                  "od.ComputerID = odd.ComputerID AND  od.OrderDetailID = odd.OrderDetailID Where ot.SaleDate = " & saleDate & _
                  " AND ot.ShopID = " & shopID & " AND ot.TransactionStatusID = " & CDbl(SIMConst.TransactionStatusEnum.ePaid) & " AND  " & _
                  "od.OrderStatusID IN (" & CDbl(SIMConst.OrderStatusEnum.eNew) & ", " & CDbl(SIMConst.OrderStatusEnum.ePrinted) & "," & CDbl(SIMConst.OrderStatusEnum.eChangeQty) & _
                  ") AND  " & _
                  "od.Price = 0 AND od.ProductSetType IN (" & CDbl(SIMConst.ProductSetTypeEnum.eNone) & ", " & CDbl(SIMConst.ProductSetTypeEnum.eBuffet) & ") AND  odd.OrderDetailID IS NULL "

        Return dbUtil.sqlExecute(strSQL, objCnn, objTrans)

    End Function

    ''' <summary>
    ''' Returns every column of the listed lines of one transaction: from OrderDetailFront when
    ''' isTempTable is set, otherwise from OrderDetail. The table names include surrounding spaces
    ''' because the next fragment starts with "Where" and no leading space.
    ''' </summary>
    Public Shared Function GetGroupOfOrderDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, _
                                            ByVal transID As Integer, ByVal transComID As Integer, ByVal groupOfOrderID As String, _
                                            ByVal isTempTable As Boolean) As DataTable
        Dim strSQL As String
        Dim tableName As String

        If isTempTable = True Then
            tableName = " OrderDetailFront "
        Else
            tableName = " OrderDetail "
        End If

        strSQL = "Select * From " & tableName & "Where TransactionID = " & transID & _
                  " AND ComputerID = " & transComID & " AND OrderDetailID IN (" & groupOfOrderID & ") "

        Return dbUtil.List(strSQL, objCnn, objTrans)

    End Function

    ''' <summary>
    ''' Copies the member, staff, main-price and other discount settings of a stored transaction
    ''' onto the front transaction row given by toTransID and toTransComID. If the source is not
    ''' found, Exit Function leaves the Integer result at its default of 0 and nothing is updated.
    ''' Otherwise the first row's values are written as text into the update.
    ''' </summary>
    Public Shared Function CloneDiscountDetailFromOrderTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, _
                                                                   ByVal fromTransID As Integer, ByVal fromTransComID As Integer, _
                                                                   ByVal toTransID As Integer, ByVal toTransComID As Integer) As Integer
        Dim strSQL As String
        Dim dt As DataTable

        strSQL = "Select MemberDiscountID, MemberPriceGroupID, StaffDiscountID, StaffPriceGroupID, " & _
                  "CalculateProductFromMainPrice, OtherPercentDiscount, OtherAmountDiscount From OrderTransaction Where TransactionID = " & fromTransID & _
                  " AND ComputerID = " & fromTransComID

        dt = dbUtil.List(strSQL, objCnn, objTrans)
        If dt.Rows.Count = 0 Then
            Exit Function
        End If

        strSQL = "Update OrderTransactionFront Set MemberDiscountID = " & dt.Rows(0)("MemberDiscountID") & _
                  ", MemberPriceGroupID = " & dt.Rows(0)("MemberPriceGroupID") & _
                  ", StaffDiscountID = " & dt.Rows(0)("StaffDiscountID") & _
                  ", StaffPriceGroupID = " & dt.Rows(0)("StaffPriceGroupID") & _
                  ", CalculateProductFromMainPrice = " & dt.Rows(0)("CalculateProductFromMainPrice") & _
                  ", OtherPercentDiscount = " & dt.Rows(0)("OtherPercentDiscount") & _
                  ", OtherAmountDiscount = " & dt.Rows(0)("OtherAmountDiscount") & " " & _
                  "Where TransactionID = " & toTransID & " AND ComputerID = " & toTransComID

        Return dbUtil.sqlExecute(strSQL, objCnn, objTrans)

    End Function

    ''' <summary>
    ''' Copies every PayByVoucher row of the source transaction into PayByVoucherFront under the
    ''' target IDs, leaving all other columns as they are. A source with no voucher rows inserts
    ''' nothing.
    ''' </summary>
    Public Shared Function ClonePayByVoucherFront(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, _
                                                ByVal fromTransID As Integer, ByVal fromTransComID As Integer, ByVal toTransID As Integer, ByVal toTransComID As Integer) As Integer
        Dim strSQL As String

        strSQL = "Insert INTO PayByVoucherFront(TransactionID, ComputerID, VoucherID, VoucherTypeID, VoucherComputerID, " & _
                  "CouponVoucherNo, ReuseCoupon, ReferenceNo, OriginalAmount, UsedAmount, IsSale, PriceGroupID, TypeID) Select " & _
                  toTransID & ", " & toTransComID & ", VoucherID, VoucherTypeID, VoucherComputerID, CouponVoucherNo, " & _
                  "ReuseCoupon, ReferenceNo, OriginalAmount, UsedAmount, IsSale, PriceGroupID, TypeID " & _
                  "From PayByVoucher Where TransactionID = " & fromTransID & _
                  " AND ComputerID = " & fromTransComID

        Return dbUtil.sqlExecute(strSQL, objCnn, objTrans)

    End Function

    ''' <summary>
    ''' Copies non-zero per-line other discounts from OrderDiscountDetail into
    ''' OrderDetailPriceOtherDiscountTemp under the target transaction, with
    ''' EachProductDiscountPercent set to 0. Each OrderDetailID is kept as it is, so the target rows
    ''' refer to the same line numbers as the source.
    ''' </summary>
    Public Shared Function CloneEachProductOtherDiscount(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, _
                                                         ByVal fromTransID As Integer, ByVal fromTransComID As Integer, _
                                                         ByVal toTransID As Integer, ByVal toTransComID As Integer) As Integer
        Dim strSQL As String


        strSQL = "Insert INTO OrderDetailPriceOtherDiscountTemp(TransactionID, ComputerID, OrderDetailID, " & _
                  "EachProductOtherDiscount, EachProductDiscountPercent) Select " & _
                  toTransID & ", " & toTransComID & ", OrderDetailID, EachProductOtherDiscount, 0 " & _
                  "From OrderDiscountDetail Where TransactionID = " & fromTransID & _
                  " AND ComputerID = " & fromTransComID & " AND EachProductOtherDiscount <> 0 "

        Return dbUtil.sqlExecute(strSQL, objCnn, objTrans)

    End Function

    ''' <summary>
    ''' Returns the listed stored lines together with the SalePrice from their OrderDiscountDetail
    ''' row. The inner comma join leaves out any line without a discount row, so zero-priced lines
    ''' appear here only once InsertMissingOrderDiscountDetailForBuffetOrderAtEndDay or other code
    ''' has given them one.
    ''' </summary>
    Public Shared Function GetGroupOfOrderDetailForChangeProduct(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, _
                                            ByVal transID As Integer, ByVal transComID As Integer, ByVal groupOfOrderID As String) As DataTable
        Dim strSQL As String

        strSQL = "Select od.*, odd.SalePrice From OrderDetail od, OrderDiscountDetail odd Where od.TransactionID = " & transID & _
                  " AND od.ComputerID = " & transComID & " AND od.OrderDetailID IN (" & groupOfOrderID & ") AND " & _
                  " od.TransactionID = odd.TransactionID AND od.ComputerID = odd.ComputerID AND od.OrderDetailID = odd.OrderDetailID "

        Return dbUtil.List(strSQL, objCnn, objTrans)


    End Function

End Class
