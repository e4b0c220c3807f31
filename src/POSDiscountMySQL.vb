' Builds the per-order price working rows for a POS transaction in MySQL and reads promotion and
' discount summaries for display. InitialCalculatePrice fills OrderDetailPriceCalculateTemp from
' OrderDetailFront in two passes, one for catalog products and one for free-text items with
' ProductID 0. It then rounds the rows whose rounding type is nonzero, copies each order's
' other-discount amount from OrderDetailPriceOtherDiscountTemp, and returns the summed total.
' Every query is keyed by the TransactionID and ComputerID pair, and many accept a comma-separated
' list of order detail IDs that is spliced into an IN clause when nonempty. The summary queries
' switch between front (working) tables and settled tables with an isTempTable flag.
Imports Microsoft.VisualBasic
Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl
Imports FrontUtil
Imports pRoMiSeUtil
Imports POSTypeClass
Imports POSMySQL
Imports POSOrderProcessSQL

Partial Friend Class POSDiscountMySQL

#Region "Calculate price and other discount into OrderDetailPriceCalculateTemp and OrderDetailPriceOtherDiscountTemp"

    '************************************************************************************************************
    'Summary: Insert Initial Data for OrderDetailPriceCalculateTemp
    '************************************************************************************************************
    Public Shared Function InitialCalculatePrice(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, _
                                                 ByVal transComID As Integer, ByVal shopID As Integer, ByVal strOrderID As String) As Decimal
        ' groupOfOrderID keeps the plain comma list because strOrderID is rewritten into an SQL
        ' fragment just below, and UpdateRoundingPriceInOrderDetailPriceCalculateTemp needs the
        ' plain list for its own IN clause.
        Dim groupOfOrderID As String = strOrderID
        If strOrderID <> "" Then
            ' The fragment starts with AND so it can be dropped straight into the WHERE clause. An
            ' empty list leaves strOrderID empty, and then every qualifying order of the
            ' transaction is inserted.
            strOrderID = " AND od.OrderDetailID IN (" & strOrderID & ") "
        End If
        'Insert Price for each Normal Product Product
        Dim strSQL As String
        ' The status list is joined into a string for the IN clause. The second insert below
        ' writes the same six values inline, so both passes select the same statuses only while
        ' the two lists match.
        Dim strOrderStatusID As String = 2 & ", " & 8 & ", " & 7 & ", " & 6 & ", " & 1 & ", " & 5
        ' First pass, for orders linked to a catalog product. The inner joins to Products,
        ' ProductDept and ProductGroup drop any order whose product has no matching department or
        ' group row. Grouping includes OrderDetailID, so each order detail gives its own row, and
        ' its ID becomes OrderID. FoodTotalPrice and CalculatePrice both start as quantity times
        ' price; for example, 3 units at 25.50 give 76.50. Every DiscountAllow* column is seeded
        ' from the order's single DiscountAllow flag.
        strSQL = "Insert INTO OrderDetailPriceCalculateTemp(" & _
            " TransactionID, ComputerID, OrderID, FoodID, FoodName, " & _
            " ShopID, FoodAmount, FoodPrice, FoodTotalPrice, FoodRetailPrice, FoodMinimumPrice, DiscountAllow, DiscountAllowSameLV, " & _
            " CalculatePrice, VATType, DiscountAllowBeforeVoucher, DiscountAllowBeforeMember, " & _
            " DiscountAllowBeforeStaff, DiscountAllowBeforeCoupon, DiscountAllowBeforeOther, " & _
            " DiscountAllowSameLVAtVoucher, DiscountAllowSameLVAtCoupon, ProductTotalPriceRoundingType)" & _
            " Select " & transID & ", " & transComID & ", Max(od.OrderDetailID), od.ProductID as FoodID, Max(p.ProductName) as FoodName, " & _
            shopID & ", Sum(od.Amount) as FoodAmount, od.Price as FoodPrice, " & _
            "   (Sum(od.Amount) * od.Price) as FoodTotalPrice, Sum(od.Amount * od.RetailPrice) as FoodRetailPrice, " & _
            "   Sum(od.Amount * od.MinimumPrice) as FoodMinimumPrice, od.DiscountAllow as DiscountAllow, od.DiscountAllow as DiscountAllowSameLV, " & _
            "   (Sum(od.Amount) * od.Price) as CalculatePrice, od.VATType, od.DiscountAllow, " & _
            "   od.DiscountAllow, od.DiscountAllow, od.DiscountAllow, od.DiscountAllow, od.DiscountAllow, " & _
            "   od.DiscountAllow, od.ProductTotalPriceRoundingType" & _
            " From OrderDetailFront od, Products p, ProductDept pd, ProductGroup pg" & _
            " Where od.ProductID = p.ProductID " & strOrderID & " AND " & _
            " p.ProductDeptID = pd.ProductDeptID AND pd.ProductGroupID = pg.ProductGroupID AND " & _
            " od.TransactionID = " & transID & " AND od.ComputerID = " & transComID & " AND " & _
            " od.OrderStatusID IN (" & strOrderStatusID & ") AND od.Deleted = 0" & _
            " Group by od.ProductID, od.OrderDetailID, od.Price, od.DiscountAllow, od.VATType, od.ProductTotalPriceRoundingType "
        ' The insert must finish before the rounding step, because that step reads the rows back
        ' from OrderDetailPriceCalculateTemp.
        dbUtil.sqlExecute(strSQL, objCnn)
        'Insert Price for each Product Other
        strSQL = "Insert INTO OrderDetailPriceCalculateTemp(" & _
            " TransactionID, ComputerID, OrderID, FoodID, FoodName, " & _
            " ShopID, FoodAmount, FoodPrice, FoodTotalPrice, FoodRetailPrice, FoodMinimumPrice, DiscountAllow, DiscountAllowSameLV, " & _
            " CalculatePrice, VATType, DiscountAllowBeforeVoucher, DiscountAllowBeforeMember, " & _
            " DiscountAllowBeforeStaff, DiscountAllowBeforeCoupon, DiscountAllowBeforeOther, " & _
            " DiscountAllowSameLVAtVoucher, DiscountAllowSameLVAtCoupon, ProductTotalPriceRoundingType)" & _
            " Select " & transID & ", " & transComID & ", Max(OrderDetailID), Max(ProductID) as FoodID, OtherFoodName as FoodName, " & _
            shopID & ", Sum(Amount) as FoodAmount, Price as FoodPrice, " & _
            "      (Sum(Amount) * Price) as FoodTotalPrice, Sum(Amount * RetailPrice) as FoodRetailPrice, " & _
            "      Sum(Amount * MinimumPrice) as FoodMinimumPrice, DiscountAllow as DiscountAllow, DiscountAllow as DiscountAllowSameLV, " & _
            "      (Sum(Amount) * Price) as CalculatePrice, VATType, od.DiscountAllow, " & _
            "   od.DiscountAllow, od.DiscountAllow, od.DiscountAllow, od.DiscountAllow, od.DiscountAllow, " & _
            "   od.DiscountAllow, od.ProductTotalPriceRoundingType" & _
            " From OrderDetailFront od" & _
            " Where ProductID = 0 AND TransactionID = " & transID & " AND ComputerID = " & transComID & _
            " AND OrderStatusID IN (1,5,2,8,6,7) AND Deleted = 0 " & strOrderID & _
            "Group by OtherFoodName, OrderDetailID, Price, DiscountAllow, VATType, ProductTotalPriceRoundingType "
        ' Second pass, for free-text items (ProductID 0) named by OtherFoodName. No product tables
        ' are joined, so catalog data never filters these rows. The column layout and the
        ' per-OrderDetailID grouping match the first pass, giving one row per order detail here as
        ' well.
        dbUtil.sqlExecute(strSQL, objCnn)

        'Update Rounding Price in OrderDetailPriceCalculateTemp
        UpdateRoundingPriceInOrderDetailPriceCalculateTemp(dbUtil, objCnn, transID, transComID, groupOfOrderID)

        'Update Each Product Other Discount value in OrderDetailPriceCalculateTemp 
        Dim tblOrderDetailPriceOtherDiscountTemp As DataTable = GetEachProductOtherDiscount(dbUtil, objCnn, transID, transComID)
        ' Other-discount values are copied only after both inserts and the rounding, so each
        ' UPDATE finds its target row by OrderID. Rows with no matching discount row are not
        ' touched by this loop.
        Dim idx As Integer
        ' GetEachProductOtherDiscount is called without an order list, so it returns discount rows
        ' for the whole transaction, not only for the orders passed in.
        For idx = 0 To tblOrderDetailPriceOtherDiscountTemp.Rows.Count - 1
            strSQL = " Update OrderDetailPriceCalculateTemp " & _
                " Set EachProductOtherDiscount = " & tblOrderDetailPriceOtherDiscountTemp.Rows(idx)("EachProductOtherDiscount") & _
                " Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND " & _
                "  OrderID = " & tblOrderDetailPriceOtherDiscountTemp.Rows(idx)("OrderDetailID")
            ' Each row is one UPDATE keyed by TransactionID, ComputerID and OrderID. That key
            ' matches exactly one row, because both inserts produce one row per order detail.
            dbUtil.sqlExecute(strSQL, objCnn)
        Next

        ' The total covers every row of the transaction in the temp table, not only the order IDs
        ' passed in. It is taken after rounding, so rounded rows add their rounded FoodTotalPrice.
        strSQL = "Select Sum(FoodTotalPrice) as TotalPrice, Count(*) as NumRows" & _
            " From OrderDetailPriceCalculateTemp Where TransactionID = " & transID & " AND ComputerID = " & transComID
        Dim tblTotalPrice As DataTable = dbUtil.List(strSQL, objCnn)
        ' SUM over zero rows yields NULL while COUNT yields 0, so the count is checked first and 0
        ' is returned instead of converting a null to Decimal.
        If tblTotalPrice.Rows(0)("NumRows") = 0 Then
            Return 0
        End If

        ' Only FoodTotalPrice is summed; CalculatePrice and the other-discount column do not
        ' affect this return value.
        Return tblTotalPrice.Rows(0)("TotalPrice")
    End Function

    '************************************************************************************************************
    'Summary: Update Rounding Price in OrderDetailPriceCalculateTemp
    '************************************************************************************************************
    Private Shared Function UpdateRoundingPriceInOrderDetailPriceCalculateTemp(ByVal dbUtil As CDBUtil, _
                                            ByVal objCnn As MySqlConnection, ByVal transID As Integer, _
                                            ByVal transComID As Integer, ByVal strOrderID As String) As Integer
        ' These three values hold one row's rounded prices before they are written back in the
        ' UPDATE below.
        Dim retailPrice, minimumPrice, totalPrice As Decimal
        Dim strSQL As String
        Dim tblData As [DataTable]
        Dim roundingType As RoundType
        Dim idx As Integer
        ' Every row of the transaction with a nonzero rounding type is read, limited to the order
        ' IDs passed when there are any.
        strSQL = "Select * From OrderDetailPriceCalculateTemp " & _
            " Where TransactionID = " & transID & " AND ComputerID = " & transComID & _
            " AND ProductTotalPriceRoundingType <> 0 "
        ' Here strOrderID is the plain comma list (the caller's groupOfOrderID), not an SQL
        ' fragment, so the IN clause is built here. An empty list rounds every row of the
        ' transaction whose rounding type is nonzero.
        If strOrderID <> "" Then
            strSQL &= " AND OrderID IN (" & strOrderID & ") "
        End If
        ' Rows with rounding type 0 are never read, so their prices stay at the unrounded values
        ' written by the inserts.
        tblData = dbUtil.List(strSQL, objCnn)
        For idx = 0 To tblData.Rows.Count - 1
            ' The stored rounding type is converted to a RoundType through
            ' clsUtilData.SetRoundingTypeVariable. The same type is then used for all three money
            ' columns of the row.
            roundingType = clsUtilData.SetRoundingTypeVariable(tblData.Rows(idx)("ProductTotalPriceRoundingType"))
            ' Each amount is rounded with pRoMiSeUtil.RoundingPrice to RoundTo.Baht, using the
            ' digit count in clsUtilData.POSNoDigitForRoundingDecimal.
            retailPrice = pRoMiSeUtil.pRoMiSeUtil.RoundingPrice(tblData.Rows(idx)("FoodRetailPrice"), _
                                                                roundingType, RoundTo.Baht, clsUtilData.POSNoDigitForRoundingDecimal)
            minimumPrice = pRoMiSeUtil.pRoMiSeUtil.RoundingPrice(tblData.Rows(idx)("FoodMinimumPrice"), _
                                                                roundingType, RoundTo.Baht, clsUtilData.POSNoDigitForRoundingDecimal)
            totalPrice = pRoMiSeUtil.pRoMiSeUtil.RoundingPrice(tblData.Rows(idx)("FoodTotalPrice"), _
                                                                roundingType, RoundTo.Baht, clsUtilData.POSNoDigitForRoundingDecimal)
            ' CalculatePrice is overwritten with the rounded total, so later discount steps that
            ' start from CalculatePrice work on the rounded figure, not on quantity times price.
            strSQL = " Update OrderDetailPriceCalculateTemp " & _
                " Set FoodRetailPrice = " & retailPrice & _
                ", FoodTotalPrice = " & totalPrice & _
                ", FoodMinimumPrice = " & minimumPrice & _
                ", CalculatePrice =" & totalPrice & _
                " Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND " & _
                "  OrderID = " & tblData.Rows(idx)("OrderID")
            ' The rows read earlier are a snapshot taken before these updates, so each row is
            ' rounded once per call.
            dbUtil.sqlExecute(strSQL, objCnn)
        Next

    End Function

    '************************************************************************************************************
    'Summary: Get Data in OrderDetailPriceCalculateTemp for each product
    '************************************************************************************************************
    Public Shared Function GetEachProductOtherDiscount(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                        ByVal transID As Integer, ByVal transComID As Integer) As DataTable
        ' Passing an empty order list means no OrderID filter, so discount rows for the whole
        ' transaction are returned.
        Return GetEachProductOtherDiscount(dbUtil, objCnn, transID, transComID, "")
    End Function

    '************************************************************************************************************
    'Summary: Get Data in OrderDetailPriceCalculateTemp for each product
    '************************************************************************************************************
    Public Shared Function GetEachProductOtherDiscount(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                        ByVal transID As Integer, ByVal transComID As Integer, ByVal strOrderID As String) As DataTable
        ' The inner join returns only orders that have rows in both temp tables. The result pairs
        ' each EachProductOtherDiscount and EachProductDiscountPercent with that order's
        ' CalculatePrice and FoodMinimumPrice.
        Dim strSQL As String = "Select opo.EachProductOtherDiscount, opo.OrderDetailID, opo.EachProductDiscountPercent," & _
                " opc.CalculatePrice, opc.FoodMinimumPrice" & _
                " From OrderDetailPriceOtherDiscountTemp opo, OrderDetailPriceCalculateTemp opc" & _
                " Where  opo.TransactionID = " & transID & " AND opo.ComputerID = " & transComID & _
                " AND  opo.TransactionID = opc.TransactionID AND opo.ComputerID = opc.ComputerID" & _
                " AND opo.OrderDetailID = opc.OrderID "
        ' A nonempty list is applied to opc.OrderID; because of the join, it limits the discount
        ' rows to the same orders.
        If strOrderID <> "" Then
            strSQL &= " AND opc.OrderID IN (" & strOrderID & ") "
        End If
        Return dbUtil.List(strSQL, objCnn)
    End Function

#End Region
   
   
#Region "Query for order price"

    '************************************************************************************************************
    'Summary: Get Data in OrderDetailPriceCalculateTemp for each product
    '************************************************************************************************************
    Public Shared Function GetPriceDetailInEachOrder(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                        ByVal transID As Integer, ByVal transComID As Integer) As DataTable
        ' Joins each front order to its calculated price row by OrderID, adding OrderStatusID,
        ' HasServiceCharge and ProductSetType, and exposing SubRoomID under the alias
        ' ReturnOrderType. The status filter admits any nonnegative status, but only orders that
        ' already have a row in OrderDetailPriceCalculateTemp come back.
        Dim strSQL As String = "Select odp.*, od.OrderStatusID, od.HasServiceCharge, od.ProductSetType, od.SubRoomID as ReturnOrderType" & _
                " From OrderDetailFront od, OrderDetailPriceCalculateTemp odp" & _
                " Where od.TransactionID = " & transID & " AND od.ComputerID = " & transComID & _
                " AND  od.TransactionID = odp.TransactionID AND od.ComputerID = odp.ComputerID" & _
                " AND  od.OrderDetailID = odp.OrderID AND od.OrderStatusID >= 0 "
        Return dbUtil.List(strSQL, objCnn)
    End Function

    '************************************************************************************************************
    'Summary: Get Other Discount Allow Amount from OrderTransactionFront
    '************************************************************************************************************
    Public Shared Function GetOtherAmountDiscount(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                        ByVal transID As Integer, ByVal transComID As Integer) As Decimal
        Dim strSQL As String = "Select OtherAmountDiscount From OrderTransactionFront" & _
            " Where TransactionID = " & transID & " AND ComputerID = " & transComID
        Dim tblOrderTransactionFront As DataTable = dbUtil.List(strSQL, objCnn)
        ' A transaction with no OrderTransactionFront row gives 0 instead of failing on Rows(0).
        If tblOrderTransactionFront.Rows.Count = 0 Then
            Return 0
        End If
        ' Only the first row is read, since TransactionID and ComputerID are expected to name one
        ' transaction row.
        Return tblOrderTransactionFront.Rows(0)("OtherAmountDiscount")
    End Function

#End Region

#Region "get promotion name"

    '************************************************************************************************************
    'Summary: Get Promotion Name and orderingNo from OrderPromotionDiscountDetailFront
    '************************************************************************************************************
    Public Shared Function GetPromotionNameInOrderPromotionDetailForDisplaySummary(ByVal dbUtil As CDBUtil, _
                        ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, _
                        ByVal groupOfOrderID As String, ByVal isTempTable As Boolean) As DataTable
        Dim strSQL, condOrderDetailID, orderDetailID, orderPromotionDetailTable As String
        ' isTempTable picks the front table holding working promotion rows; False reads the
        ' settled OrderPromotionDiscountDetail table.
        If isTempTable = True Then
            orderPromotionDetailTable = "OrderPromotionDiscountDetailFront"
            orderDetailID = "OrderID"
        Else
            orderPromotionDetailTable = "OrderPromotionDiscountDetail"
            orderDetailID = "OrderDetailID"
        End If
        'Select Summary Discount Price for each CalculateOrder and PriceGroup
        If groupOfOrderID = "" Then
            condOrderDetailID = " "
        Else
            ' An empty list leaves a single space, so the WHERE clause covers every promotion row
            ' of the transaction.
            condOrderDetailID = " AND opd.OrderDetailID IN (" & groupOfOrderID & ") "
        End If

        'Select Conditon : CalculateOrder, PriceGroupName, TypeID, DiscountPrice Summary
        strSQL = "Select pp.PromotionPriceName, opd.TypeID, opd.CalculateOrder, opd.DiscountNo," & _
            " Sum(DiscountPrice) as DiscountPrice From " & orderPromotionDetailTable & " opd LEFT OUTER JOIN PromotionPriceGroup pp" & _
            " ON  opd.PriceGroupID = pp.PriceGroupID" & _
            " Where opd.TransactionID = " & transID & " AND opd.ComputerID = " & transComID & _
            condOrderDetailID & " Group By pp.PromotionPriceName, opd.TypeID, opd.CalculateOrder, opd.DiscountNo" & _
            " Order by opd.CalculateOrder, opd.DiscountNo "
        'Select Conditon : CalculateOrder, PriceGroupName, TypeID, DiscountPrice Summary, Count NumberDiscount
        strSQL = "Select pp.PromotionPriceName, opd.TypeID, opd.CalculateOrder, " & _
            "Sum(DiscountPrice) as DiscountPrice, Count(Distinct opd.DiscountNo) as NumberDiscount" & _
            " From " & orderPromotionDetailTable & " opd LEFT OUTER JOIN PromotionPriceGroup pp" & _
            " ON  opd.PriceGroupID = pp.PriceGroupID" & _
            " Where opd.TransactionID = " & transID & " AND opd.ComputerID = " & transComID & _
            condOrderDetailID & " Group By pp.PromotionPriceName, opd.TypeID, opd.CalculateOrder" & _
            " Order by opd.CalculateOrder "
        ' The query that runs groups by price group name, TypeID and CalculateOrder. It sums
        ' DiscountPrice and returns the count of distinct DiscountNo values as NumberDiscount, in
        ' CalculateOrder order. The LEFT OUTER JOIN keeps rows whose PriceGroupID has no
        ' PromotionPriceGroup entry, with a null PromotionPriceName.
        Return dbUtil.List(strSQL, objCnn)
    End Function

    '************************************************************************************************************
    'Summary: Get Promotion Name in OrderTransactionFront
    '************************************************************************************************************
    Public Shared Function GetPromotionNameInOrderTransactionForDisplaySummary(ByVal dbUtil As CDBUtil, _
                        ByVal objCnn As MySqlConnection, ByVal originalTransID As Integer, ByVal originalTransComID As Integer, _
                        ByVal splitTransID As Integer, ByVal splitTransComID As Integer, ByVal groupOfOriginalOrderID As String, _
                        ByVal isTempTable As Boolean, ByVal hasNPriceDiscount As Boolean, ByVal hasMemberDiscount As Boolean, _
                        ByVal hasStaffDiscount As Boolean, ByVal hasCouponDiscount As Boolean, ByVal hasVoucherDiscount As Boolean) As DataTable

        Dim condOriginalOrderDetailID, orderDetailID As String
        Dim orderTransacionTable, orderDetailTable, orderDiscountDetailTable, payByVoucherTable As String


        ' With every flag False no SELECT is built, and a new DataTable with no columns is
        ' returned. Callers must not assume columns exist in that case.
        If Not hasMemberDiscount And Not hasStaffDiscount And Not hasCouponDiscount And Not hasVoucherDiscount And Not hasNPriceDiscount Then
            Return New DataTable
        End If

        'Set Variable for select temp table or original table
        If isTempTable = True Then
            orderTransacionTable = "OrderTransactionFront"
            orderDetailTable = "OrderDetailFront"
            orderDiscountDetailTable = "OrderDetailPriceCalculateTemp"
            payByVoucherTable = "PayByVoucherFront"
            orderDetailID = "OrderID"
        Else
            orderTransacionTable = "OrderTransaction"
            orderDetailTable = "OrderDetail"
            orderDiscountDetailTable = "OrderDiscountDetail"
            payByVoucherTable = "PayByVoucher"
            orderDetailID = "OrderDetailID"
        End If
        'Set Condition OrderDetailID for Query
        If groupOfOriginalOrderID = "" Then
            condOriginalOrderDetailID = " "
        Else
            ' This order-ID filter is used only by the N-price section below, which reads the
            ' original transaction's orders.
            condOriginalOrderDetailID = " AND od.OrderDetailID IN (" & groupOfOriginalOrderID & ") "
        End If

        ' Each enabled section is appended with UNION, and the constant OrderingNo fixes display
        ' order: voucher 1, N-price 2, member 3, staff 4, coupon 5. UNION, not UNION ALL, also
        ' merges identical rows across sections.
        Dim unionSQL As String = ""

        'Select Member Discount From OrderTransactionFront
        If hasMemberDiscount = True Then
            ' The member and staff sections read price group IDs from the split transaction's row
            ' and report DiscountPrice as 0.0. A price group ID of 0 is excluded, so a transaction
            ' without a member group adds no row.
            unionSQL = "Select 3 as OrderingNo, pp.PromotionPriceName, pp.TypeID, 0.0 as DiscountPrice" & _
                " From " & orderTransacionTable & " ot, PromotionPriceGroup pp" & _
                " Where ot.MemberPriceGroupID = pp.PriceGroupID AND ot.MemberPriceGroupID <> 0 AND " & _
                " ot.TransactionID = " & splitTransID & " AND ot.ComputerID = " & splitTransComID
        End If

        'Select Staff Discount From OrderTransactionFront
        If hasStaffDiscount = True Then
            ' The separator is added only when an earlier section exists, so the statement never
            ' starts with UNION whatever flags are set.
            If unionSQL <> "" Then
                unionSQL &= " UNION "
            End If
            unionSQL &= "Select 4 as OrderingNo, pp.PromotionPriceName, pp.TypeID, 0.0 as DiscountPrice" & _
                " From " & orderTransacionTable & " ot, PromotionPriceGroup pp" & _
                " Where ot.StaffPriceGroupID = pp.PriceGroupID AND ot.StaffPriceGroupID <> 0 AND " & _
                " ot.TransactionID = " & splitTransID & " AND ot.ComputerID = " & splitTransComID
        End If

        'Select Coupon Discount From PayByVoucher and VoucherDetail
        If hasCouponDiscount = True Then
            If unionSQL <> "" Then
                unionSQL &= " UNION "
            End If
            ' The coupon and voucher sections differ only in the vd.TypeID value and OrderingNo.
            ' Each sums UsedAmount from the voucher payment table per price group, for the split
            ' transaction keys.
            unionSQL &= "Select 5 as OrderingNo, pp.PromotionPriceName, pp.TypeID, Sum(UsedAmount) as DiscountPrice" & _
                " From VoucherDetail vd, " & payByVoucherTable & " pv, PromotionPriceGroup pp" & _
                " Where pv.PriceGroupID = pp.PriceGroupID AND pv.VoucherTypeID = vd.VoucherTypeID AND vd.TypeID = 4 AND " & _
                " pv.TransactionID = " & splitTransID & " AND pv.ComputerID = " & splitTransComID & _
                " Group by pp.PromotionPriceName, pp.TypeID "
        End If

        'Select Voucher Discount From PayByVoucher and VoucherDetail
        If hasVoucherDiscount = True Then
            If unionSQL <> "" Then
                unionSQL &= " UNION "
            End If
            unionSQL &= "Select 1 as OrderingNo, pp.PromotionPriceName, pp.TypeID, Sum(UsedAmount) as DiscountPrice" & _
                " From VoucherDetail vd, " & payByVoucherTable & " pv, PromotionPriceGroup pp" & _
                " Where pv.PriceGroupID = pp.PriceGroupID AND pv.VoucherTypeID = vd.VoucherTypeID AND vd.TypeID = 5 AND " & _
                " pv.TransactionID = " & splitTransID & " AND pv.ComputerID = " & splitTransComID & _
                " Group by pp.PromotionPriceName, pp.TypeID "
        End If

        'Select Discount for NPrice and CouponPrice at OrderDetailPriceCalculateTemp
        If hasNPriceDiscount = True Then
            If unionSQL <> "" Then
                unionSQL &= " UNION "
            End If
            ' Unlike the other sections, N-price uses the original transaction keys and the
            ' optional order-ID list. It sums PricePromotionDiscount from the discount table,
            ' joined on the ID column chosen above, and only for orders with status 1 or 5 and a
            ' nonzero PromotionNPriceID.
            unionSQL &= "Select 2 as OrderingNo, pp.PromotionPriceName, pp.TypeID," & _
                " Sum(PricePromotionDiscount) as DiscountPrice" & _
                " From " & orderDetailTable & " od, " & orderDiscountDetailTable & " odd, PromotionPriceGroup pp" & _
                " Where od.TransactionID = odd.TransactionID AND od.ComputerID = odd.ComputerID AND " & _
                " od.OrderDetailID = odd." & orderDetailID & " AND od.TransactionID = " & originalTransID & _
                " AND  od.ComputerID = " & originalTransComID & condOriginalOrderDetailID & _
                " AND  od.OrderStatusID IN (" & 1 & "," & 5 & _
                ") AND od.PromotionNPriceID = pp.PriceGroupID AND od.PromotionNPriceID <> 0" & _
                " Group by pp.PromotionPriceName, pp.TypeID "
        End If

        ' The ORDER BY applies to the whole UNION result, so rows come back in OrderingNo order
        ' and then by TypeID across all sections.
        unionSQL &= " Order by OrderingNo, TypeID "
        Return dbUtil.List(unionSQL, objCnn)
    End Function

    '************************************************************************************************************
    'Summary: Get PromotionName and Amount from OrderPromotionDiscountDetailFront
    '*	
    '*	IN:  transID, comID, isTempTable : True
    '*		----- isOriginalTransID : True : Info for Original Bill   
    '*		----- isOriginalTransID : False : Info for Split Bill   
    '*           ----- fromComID : ID for temp table (HardCode 9999)
    '*           ----- isSummaryForEachSplit : True : Summary for each Split Bill
    '************************************************************************************************************
    Public Shared Function GetPromotionNameInOrderPromotionDetailForDisplaySummaryForSplitTransaction( _
                        ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, _
                        ByVal comID As Integer, ByVal isTempTable As Boolean, ByVal isOriginalTransID As Boolean, _
                        ByVal fromComID As Integer, ByVal isSummaryForEachSplit As Boolean) As DataTable
        ' OPD and ST hold table names, chosen between front and settled versions by isTempTable.
        Dim strSQL, tblPromotionName, OPD, ST As String
        Dim tblData As DataTable
        'Create Temp Table to Select TransactionID Condition 
        If isTempTable = True Then
            OPD = "OrderPromotionDiscountDetailFront"
            ST = "SplitOrderTransactionFront"
        Else
            OPD = "OrderPromotionDiscountDetail"
            ST = "SplitOrderTransaction"
        End If

        ' The scratch table name ends with fromComID, so calls with different fromComID values use
        ' separate tables, while calls sharing a value share one table.
        tblPromotionName = "SelectSplitTransID" & fromComID
        'Drop Table if Exists SelectSplitTransID16
        strSQL = "Drop Table If Exists " & tblPromotionName & ";"
        ' Dropping first removes rows left by an earlier run that did not reach its final drop, so
        ' stale transaction keys never join in.
        dbUtil.sqlExecute(strSQL, objCnn)

        'Create Table if not Exists SelectSplitTransID16
        strSQL = "Create Table If Not Exists " & tblPromotionName & " (" & _
            "TransactionID int Not Null, " & _
            "ComputerID int Not Null, " & _
            "SplitNo int NOT NULL); "
        dbUtil.sqlExecute(strSQL, objCnn)

        'Select Split TransactionID Insert into Temp Table
        strSQL = "Insert INTO " & tblPromotionName & "(TransactionID, ComputerID, SplitNo) "
        ' For a split bill, the scratch table gets one row with the given keys and SplitNo 0. For
        ' an original bill, it gets one row per split recorded in the split table, which may be
        ' none, giving an empty result.
        If isOriginalTransID = False Then
            strSQL &= " VALUES(" & transID & ", " & comID & ", 0 )"
        Else
            strSQL &= "Select SplitTransactionID, SplitComputerID, SplitNo" & _
                    " From " & ST & " Where OriginalTransactionID = " & transID & _
                    " AND OriginalComputerID = " & comID
        End If
        dbUtil.sqlExecute(strSQL, objCnn)

        'Select Summary Discount Price for each CalculateOrder and PriceGroup
        If isSummaryForEachSplit = True Then
            ' Per-split mode groups by each split's keys and SplitNo, so every split bill gets its
            ' own subtotals per price group and CalculateOrder.
            strSQL = "Select sp.TransactionID, sp.ComputerID, sp.SplitNo," & _
                " pp.PromotionPriceName, opd.TypeID, opd.CalculateOrder, " & _
                " Sum(DiscountPrice) as DiscountPrice" & _
                " From " & tblPromotionName & " sp JOIN " & OPD & " opd " & _
                " ON opd.TransactionID = sp.TransactionID AND opd.ComputerID = sp.ComputerID " & _
                " LEFT OUTER JOIN PromotionPriceGroup pp ON" & _
                " opd.PriceGroupID = pp.PriceGroupID" & _
                " Group By sp.TransactionID, sp.ComputerID, sp.SplitNo, pp.PromotionPriceName, opd.TypeID, opd.CalculateOrder" & _
                " Order by sp.TransactionID, sp.ComputerID, sp.SplitNo, opd.CalculateOrder "
        Else
            ' Combined mode drops the split columns from the grouping, so the totals for a price
            ' group and CalculateOrder are summed across all the splits.
            strSQL = "Select pp.PromotionPriceName, opd.TypeID, opd.CalculateOrder," & _
                " Sum(DiscountPrice) as DiscountPrice" & _
                " From " & tblPromotionName & " sp JOIN " & OPD & " opd " & _
                " ON opd.TransactionID = sp.TransactionID AND opd.ComputerID = sp.ComputerID " & _
                " LEFT OUTER JOIN PromotionPriceGroup pp ON" & _
                " opd.PriceGroupID = pp.PriceGroupID" & _
                " Group By pp.PromotionPriceName, opd.TypeID, opd.CalculateOrder Order by opd.CalculateOrder "
        End If
        ' The result is read into memory before the scratch table is dropped, so the returned
        ' DataTable does not depend on the table.
        tblData = dbUtil.List(strSQL, objCnn)
        'Drop Temp Table
        strSQL = "Drop Table If Exists " & tblPromotionName & ";"
        ' If List throws, this drop does not run, and the table stays until the next call with the
        ' same fromComID drops it first.
        dbUtil.sqlExecute(strSQL, objCnn)

        Return tblData
    End Function

#End Region

#Region "Update Price and other discount from OrderDetailPriceCalculateTemp and OrderDetailPriceOtherDiscountTemp"

    '************************************************************************************************************
    'Summary: Delete coupon price promotion data from OrderPromotionDiscountDetailFront
    '************************************************************************************************************
    Public Shared Function DeleteDataInOrderPromotionDetailFrontForCouponPricePromotion(ByVal dbUtil As CDBUtil, _
                    ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Integer

        ' Deletes only the transaction's rows with TypeID 2 that also have nonzero VoucherID and
        ' LinkID. Other TypeID 2 rows are kept.
        Dim strSQL As String = "Delete From OrderPromotionDiscountDetailFront" & _
            " Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND " & _
            " TypeID = " & 2 & _
            " AND VoucherID <> 0 AND LinkID <> 0 "
        dbUtil.sqlExecute(strSQL, objCnn)
    End Function

    '************************************************************************************************************
    'Summary: Delete Data from OrderPromotionDiscountDetailFront
    '************************************************************************************************************
    Public Shared Function DeleteDataInOrderPromotionDetailFront(ByVal dbUtil As CDBUtil, _
                    ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, _
                    ByVal delDiscountTypeID As String) As Integer
        Dim strSQL As String
        Dim tblPromotion As DataTable
        ' The matching rows are counted first, and the DELETE runs only when at least one row
        ' exists.
        strSQL = "Select TypeID From OrderPromotionDiscountDetailFront Where TransactionID = " & transID & _
            " AND ComputerID = " & transComID
        ' delDiscountTypeID is a comma-separated TypeID list; an empty value removes promotion
        ' rows of every type for the transaction.
        If delDiscountTypeID <> "" Then
            strSQL &= " AND TypeID IN (" & delDiscountTypeID & ") "
        End If
        tblPromotion = dbUtil.List(strSQL, objCnn)
        If tblPromotion.Rows.Count > 0 Then
            ' The DELETE uses the same filter as the SELECT above, so it removes exactly the rows
            ' that were counted.
            strSQL = "Delete From OrderPromotionDiscountDetailFront Where TransactionID = " & transID & _
                " AND ComputerID = " & transComID
            If delDiscountTypeID <> "" Then
                strSQL &= " AND TypeID IN (" & delDiscountTypeID & ") "
            End If
            dbUtil.sqlExecute(strSQL, objCnn)
        End If
    End Function

#End Region

End Class
