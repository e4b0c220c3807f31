' Builds and runs the MySQL queries that load order lines and promotion price-group data for the
' N-promotion and discount calculation, and inserts bonus lines for it. Every query is keyed by a
' transaction ID plus a computer ID, so rows from different terminals stay apart.
' AddNewBonusProduct writes to OrderDetailFront and OrderDetailPriceCalculateTemp, and the
' order-line readers then join those two tables back to PromotionPriceGroup. Any caller-supplied
' comma-separated ID list first goes through ToIDList, which rejects anything that is not an
' integer. Only that normalized text is put into an IN clause.
Imports POSMySQL.POSControl
Imports MySql.Data.MySqlClient
Imports System.Collections.Generic
Imports System.Globalization

Partial Friend Class POSDiscountMySQL

#Region "Retrieve function"

#Region "Function used for other task"
    ''' <summary>
    ''' Inserts one order line for a bonus product, then copies it into the price-calculation temp
    ''' table so the promotion readers can pick it up. Both statements run on the same connection
    ''' and transaction, and the order matters. The second insert reads back the row the first one
    ''' just wrote, so it only finds that row because it is still inside the uncommitted
    ''' transaction.
    ''' </summary>
    Public Shared Function AddNewBonusProduct(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal newOrderID As Integer, ByVal transID As Integer, ByVal transComID As Integer, ByVal saleMode As Integer, ByVal productID As Integer, ByVal amount As Double, ByVal retailPrice As Decimal, ByVal price As Decimal, ByVal productVATType As Integer, ByVal promoNID As Integer, ByVal productSet As Integer, ByVal bonusStatus As Integer, ByVal hasServiceCharge As Integer, ByVal printStatus As Integer, ByVal orderStaffID As Integer, ByVal orderComID As Integer, ByVal orderTime As String, ByVal shopID As Integer) As Integer
        ' MinimumPrice and DiscountAllow are written as 0 and Comment as empty text. OrderStatusID
        ' takes the bonusStatus argument. Numbers are formatted with the invariant culture so the
        ' decimal separator is always a dot. orderTime is placed into the SQL unquoted, so the
        ' caller must pass a complete SQL expression for the date-time.
        Dim strSQL As String = "Insert INTO OrderDetailFront(TransactionID, ComputerID, OrderDetailID, " & _
              "ProductID, Amount, RetailPrice, Price, " & _
              "MinimumPrice, SaleMode, VATType, DiscountAllow, OrderStatusID, PromotionNPriceID, Comment, " & _
              "ProductSetType, HasServiceCharge, PrintStatus, OrderStaffID, OrderComputerID, SubmitOrderDateTime) Values(" & _
              transID & ", " & transComID & ", " & newOrderID & " , " & _
              productID & ", " & amount.ToString(CultureInfo.InvariantCulture) & ", " & retailPrice.ToString(CultureInfo.InvariantCulture) & "," & price.ToString(CultureInfo.InvariantCulture) & ", 0, " & saleMode & ", " & productVATType & ", 0, " & _
              bonusStatus & ", " & promoNID & ", ''" & ", " & productSet & ", " & hasServiceCharge & ", " & printStatus & _
              ", " & orderStaffID & ", " & orderComID & ", " & orderTime & ")"

        dbUtil.sqlExecute(strSQL, objcnn, objTrans)

        ' Builds the temp row from the line just inserted, using totals multiplied by amount. For
        ' example, Amount 2 and Price 15.5 give FoodTotalPrice and CalculatePrice of 31.0. Because
        ' MinimumPrice was written as 0, FoodMinimumPrice is also 0. The inner joins to Products,
        ' ProductDept and ProductGroup mean no temp row is created if the product lacks a
        ' department or group.
        strSQL = "Insert INTO OrderDetailPriceCalculateTemp( " & _
                 "TransactionID, ComputerID, OrderID, FoodID, FoodName, " & _
                 " ShopID, FoodAmount, FoodPrice, FoodTotalPrice, FoodRetailPrice, FoodMinimumPrice, DiscountAllow, CalculatePrice, VATType ) " & _
                 "Select " & transID & _
                     ", " & transComID & _
                     ", " & newOrderID & _
                     ", od.ProductID as FoodID, p.ProductName as FoodName, " & _
                     shopID & ", od.Amount as FoodAmount, od.Price as FoodPrice,  " & _
                     "  (od.Amount * od.Price) as FoodTotalPrice, od.Amount * od.RetailPrice as FoodRetailPrice, " & _
                     "  (od.Amount * od.MinimumPrice) as FoodMinimumPrice, od.DiscountAllow as DiscountAllow, " & _
                     "  (od.Amount * od.Price) as CalculatePrice, od.VATType " & _
                 "From OrderDetailFront od, Products p, ProductGroup pg, ProductDept pd Where od.ProductID = p.ProductID AND  " & _
                 "p.ProductDeptID = pd.ProductDeptID AND pd.ProductGroupID = pg.ProductGroupID AND  " & _
                 "od.TransactionID = " & transID & _
                     " AND od.ComputerID = " & transComID & _
                     " AND od.OrderDetailID = " & newOrderID
        dbUtil.sqlExecute(strSQL, objcnn, objTrans)
    End Function

    ''' <summary>
    ''' Reports whether the transaction has any row in OrderDetailPriceOtherDiscountTemp. It returns
    ''' True as soon as one row exists, whatever value EachProductOtherDiscount holds.
    ''' </summary>
    Public Shared Function HasEachProductDiscount(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Boolean
        Dim strSQL As String = "Select EachProductOtherDiscount From OrderDetailPriceOtherDiscountTemp " & _
              "Where TransactionID = " & transID & " AND ComputerID = " & transComID
        Dim tblDiscount As DataTable = dbUtil.List(strSQL, objcnn)
        If tblDiscount.Rows.Count = 0 Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Returns every voucher payment of the transaction, joined to its promotion price group and
    ''' its voucher-type detail, with all columns of the three tables. Rows come back in InputID
    ''' order. A payment whose price group or voucher type has no match is left out by the inner
    ''' joins.
    ''' </summary>
    Public Shared Function GetCouponVoucherDiscountFromTransaction(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As DataTable
        Dim strSQL As String = "Select pv.*, pp.*, vd.* From PayByVoucherFront pv, PromotionPriceGroup pp, VoucherDetail vd " & _
            "Where TransactionID = " & transID & _
            " AND ComputerID = " & transComID & _
            " AND  pv.PriceGroupID = pp.PriceGroupID AND vd.VoucherTypeID = pv.VoucherTypeID Order By InputID "
        Return dbUtil.List(strSQL, objcnn)
    End Function

    ''' <summary>
    ''' Returns the transaction's order lines that carry an N-promotion with a non-zero AmountType,
    ''' excluding lines whose ProductSetType is -1. When strOrderID is given, only the listed
    ''' OrderDetailIDs are returned.
    ''' </summary>
    Public Shared Function GetNPromotionProductFromOrderDetailVersion5(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, ByVal transID As Integer, ByVal comID As Integer, ByVal strOrderID As String) As DataTable
        Dim strSpecOrder As String
        If strOrderID <> "" Then
            ' ToIDList throws ArgumentException on any non-integer entry, so a malformed list
            ' fails here instead of reaching the SQL.
            strSpecOrder = " AND od.OrderDetailID IN (" & ToIDList(strOrderID) & ") "
        Else
            strSpecOrder = " "
        End If

        ' The first half of the UNION takes statuses 1 and 5 and reads CalculatePrice and
        ' FoodMinimumPrice from the calculation temp table. Status 1 also needs DiscountAllow = 1
        ' in that temp row. The second half takes statuses 6, 7 and 8 without the temp table,
        ' computing Price * Amount and Amount * MinimumPrice directly from OrderDetailFront. UNION
        ' drops identical rows, and the final Order by ProductID sorts the combined result.
        Dim strSQL As String = "Select od.OrderDetailID, od.ProductID, od.OrderStatusID, odpt.CalculatePrice, od.Amount, ppg.PriceGroupID, " & _
          "  ppg.AmountType, ppg.ProductAmount, ppg.PriceAmount, ppg.PercentDiscount, ppg.DiscountAmount, odpt.FoodMinimumPrice, " & _
          "  ppg.AllowOtherPromo as PromoAllowDiscount, od.DiscountAllow as OrderAllowDiscount, od.ProductSetType " & _
          "From OrderDetailFront od, PromotionPriceGroup ppg, OrderDetailPriceCalculateTemp odpt " & _
          " Where od.TransactionID = " & transID & _
          " AND od.ComputerID = " & comID & _
          " AND  " & _
          " (((od.OrderStatusID IN (1)) AND (odpt.DiscountAllow = 1)) OR (od.OrderStatusID IN (5))) AND  " & _
          " od.PromotionNPriceID <> 0 AND od.PromotionNPriceID = ppg.PriceGroupID AND  " & _
          " od.OrderDetailID = odpt.OrderID AND od.TransactionID = odpt.TransactionID AND od.ComputerID = odpt.ComputerID AND  " & _
          " ppg.AmountType <> 0 AND od.ProductSetType <> -1 " & strSpecOrder & _
          " UNION Select od.OrderDetailID, od.ProductID, od.OrderStatusID, (od.Price * od.Amount) as CaculatePrice, od.Amount,  " & _
          "  ppg.PriceGroupID, ppg.AmountType, ppg.ProductAmount, ppg.PriceAmount, ppg.PercentDiscount, ppg.DiscountAmount,  " & _
          "  (od.Amount * od.MinimumPrice) as FoodMinimumPrice, ppg.AllowOtherPromo as PromoAllowDiscount, " & _
          " od.DiscountAllow as OrderAllowDiscount, od.ProductSetType " & _
          "From OrderDetailFront od, PromotionPriceGroup ppg " & _
          " Where od.TransactionID = " & transID & _
          " AND od.ComputerID = " & comID & _
          " AND  " & _
          " od.OrderStatusID IN (6,7,8) AND od.PromotionNPriceID <> 0 AND od.PromotionNPriceID = ppg.PriceGroupID AND  " & _
          " ppg.AmountType <> 0 ANd od.ProductSetType <> -1 " & strSpecOrder & "Order by ProductID "
        Return dbUtil.List(strSQL, objcnn)
    End Function

    ''' <summary>
    ''' Returns the transaction's N-promotion order lines with their price-group settings. It stages
    ''' the rows through a temporary table so that their order can be controlled per promotion.
    ''' Lines with status 2 or 1 need DiscountAllow = 1 in the calculation temp table, while lines
    ''' with status 5 or 7 are taken regardless.
    ''' </summary>
    Public Shared Function GetNPromotionProductFromOrderDetailVersion6(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, ByVal transID As Integer, ByVal comID As Integer, ByVal strOrderID As String, ByVal posComID As Integer) As DataTable
        Dim strOrderStatusID, strPaidOrderStatusID As String, strSpecOrder As String
        If strOrderID <> "" Then
            strSpecOrder = " AND od.OrderDetailID IN (" & ToIDList(strOrderID) & ") "
        Else
            strSpecOrder = " "
        End If
        strOrderStatusID = "2, 1"
        strPaidOrderStatusID = "5, 7"
        Dim strSQL As String = "Select od.OrderDetailID, od.ProductID, od.OrderStatusID, odpt.CalculatePrice, od.Amount, ppg.PriceGroupID, " & _
          "  ppg.AmountType, ppg.NPromotionBaseOn, ppg.NPromotionAmountTypeProduct, ppg.NextReceiptCouponVoucherTypeID, " & _
          "  ppg.ProductAmount, ppg.PriceAmount, ppg.PercentDiscount, ppg.DiscountAmount, ppg.PriceType, " & _
          "  ppg.BonusProductAmount, odpt.FoodMinimumPrice,  " & _
          "  ppg.AllowOtherPromo as PromoAllowDiscount, ppg.AllowOtherPromoSameLV as PromoAllowDiscountSameLV,  " & _
          " od.DiscountAllow as OrderAllowDiscount,  " & _
          " od.ProductSetType, (odpt.CalculatePrice/ odpt.ProductAmount) as CalculatePricePerUnit, od.SaleMode, od.SubmitOrderDateTime,  " & _
          " ppg.PriceFromTime, ppg.PriceToTime " & _
          "From OrderDetailFront od, PromotionPriceGroup ppg, OrderDetailPriceCalculateTemp odpt " & _
          " Where od.TransactionID = " & transID & _
          " AND od.ComputerID = " & comID & _
          " AND  " & _
          " (((od.OrderStatusID IN (" & strOrderStatusID & ")) AND (odpt.DiscountAllow = 1)) OR (od.OrderStatusID IN (" & strPaidOrderStatusID & "))) AND  " & _
          " od.PromotionNPriceID <> 0 AND od.PromotionNPriceID = ppg.PriceGroupID AND  " & _
          " od.OrderDetailID = odpt.OrderID AND od.TransactionID = odpt.TransactionID AND od.ComputerID = odpt.ComputerID AND  " & _
          " ppg.AmountType <> 0 AND od.ProductSetType <> -1 " & strSpecOrder

        ' The staging table name carries the computer ID, so terminals working at the same time do
        ' not share it. Any table left over from an earlier run is dropped first so the
        ' auto-increment ID restarts and no stale rows mix in.
        strSQL = "Drop Table If Exists NPromotionProductTemp" & comID & ";"
        dbUtil.sqlExecute(strSQL, objcnn)

        ' The auto-increment ID records the order in which rows are inserted, and the final read
        ' sorts on it. The column list must match the two INSERT ... SELECT statements below
        ' column for column.
        strSQL = "Create Table If Not Exists NPromotionProductTemp" & comID & " (ID int Auto_Increment Primary Key, " & _
                "OrderDetailID int NOT NULL, ProductID int NOT NULL, " & _
                " OrderStatusID int NOT NULL, SaleMode int NOT NULL,  CalculatePrice decimal(18,4), Amount decimal(18,4), PriceGroupID int NOT NULL,  " & _
                 " AmountType int NOT NULL, NPromotionBaseOn tinyint NOT NULL, NPromotionAmountTypeProduct tinyint NOT NULL, " & _
                " NextReceiptCouponVoucherTypeID int NOT NULL, ProductAmount decimal(18,4), PriceAmount decimal(18,4),  " & _
                " PercentDiscount decimal(18,4), DiscountAmount decimal(18,4), PriceType tinyint NOT NULL, " & _
                " BonusProductAmount decimal(18,4), FoodMinimumPrice decimal(18,4),  " & _
                " PromoAllowDiscount tinyint NOT NULL, PromoAllowDiscountSameLV tinyint NOT NULL ,  " & _
                " PromotionProperty varchar(100) NULL, OrderAllowDiscount tinyint NOT NULL, ProductSetType int NOT NULL, " & _
                " CalculatePricePerUnit decimal(18,4), DiscountFromMinPriceToMax tinyint NOT NULL, SubmitOrderDateTime datetime NULL, " & _
                " PriceFromTime datetime NULL, PriceToTime datetime NULL); "

        dbUtil.sqlExecute(strSQL, objcnn)

        ' The first batch takes price groups with DiscountFromMinPriceToMax = 0, sorted by unit
        ' price ascending, then total, then OrderDetailID. CalculatePricePerUnit is CalculatePrice
        ' divided by FoodAmount from the temp table. For example, CalculatePrice 90 with
        ' FoodAmount 3 gives 30.
        strSQL = "Insert INTO NPromotionProductTemp" & comID & "(OrderDetailID, ProductID, OrderStatusID, SaleMode, " & _
            " CalculatePrice, Amount, PriceGroupID, AmountType, NPromotionBaseOn, NPromotionAmountTypeProduct, " & _
            " NextReceiptCouponVoucherTypeID, ProductAmount, PriceAmount, PercentDiscount, DiscountAmount, PriceType, " & _
            " BonusProductAmount, FoodMinimumPrice, " & _
            " PromoAllowDiscount, PromoAllowDiscountSameLV, PromotionProperty, OrderAllowDiscount, ProductSetType, CalculatePricePerUnit, " & _
            " DiscountFromMinPriceToMax, SubmitOrderDateTime, PriceFromTime, PriceToTime) " & _
            "Select od.OrderDetailID, od.ProductID, od.OrderStatusID, od.SaleMode, odpt.CalculatePrice, od.Amount, ppg.PriceGroupID, " & _
            " ppg.AmountType, ppg.NPromotionBaseOn, ppg.NPromotionAmountTypeProduct, ppg.NextReceiptCouponVoucherTypeID, " & _
            " ppg.ProductAmount, ppg.PriceAmount, ppg.PercentDiscount, ppg.DiscountAmount, ppg.PriceType, " & _
            " ppg.BonusProductAmount, odpt.FoodMinimumPrice,  " & _
            " ppg.AllowOtherPromo as PromoAllowDiscount, ppg.AllowOtherPromoSameLV as PromoAllowDiscountSameLV,  " & _
            " ppg.PromotionProperty, od.DiscountAllow as OrderAllowDiscount,  " & _
            " od.ProductSetType, (odpt.CalculatePrice/ odpt.FoodAmount) as CalculatePricePerUnit,  " & _
            " ppg.DiscountFromMinPriceToMax, od.SubmitOrderDateTime, ppg.PriceFromTime, ppg.PriceToTime " & _
            "From OrderDetailFront od, PromotionPriceGroup ppg, OrderDetailPriceCalculateTemp odpt " & _
            " Where od.TransactionID = " & transID & _
            " AND od.ComputerID = " & comID & _
            " AND  " & _
            " (((od.OrderStatusID IN (" & strOrderStatusID & ")) AND (odpt.DiscountAllow = 1)) OR (od.OrderStatusID IN (" & strPaidOrderStatusID & "))) AND  " & _
            " od.PromotionNPriceID <> 0 AND od.PromotionNPriceID = ppg.PriceGroupID AND  " & _
            " od.OrderDetailID = odpt.OrderID AND od.TransactionID = odpt.TransactionID AND  " & _
            " od.ComputerID = odpt.ComputerID AND ppg.AmountType <> 0 AND od.ProductSetType <> -1 AND  " & _
            " ppg.DiscountFromMinPriceToMax = 0 " & strSpecOrder & _
            " Order By CalculatePricePerUnit, CalculatePrice, OrderDetailID  "
        dbUtil.sqlExecute(strSQL, objcnn)

        ' The second batch takes price groups with DiscountFromMinPriceToMax = 1, sorted by unit
        ' price descending, and receives higher IDs than every row of the first batch. For
        ' example, first-batch unit prices 30 and 50 get IDs 1 and 2, and second-batch unit prices
        ' 30 and 50 get IDs 3 (the 50) and 4 (the 30).
        strSQL = "Insert INTO NPromotionProductTemp" & comID & "(OrderDetailID, ProductID, OrderStatusID, SaleMode, " & _
            " CalculatePrice, Amount, PriceGroupID, AmountType, NPromotionBaseOn, NPromotionAmountTypeProduct, " & _
            " NextReceiptCouponVoucherTypeID, ProductAmount, PriceAmount, PercentDiscount, DiscountAmount, PriceType, " & _
            " BonusProductAmount, FoodMinimumPrice, " & _
            " PromoAllowDiscount, PromoAllowDiscountSameLV, PromotionProperty, OrderAllowDiscount, ProductSetType, CalculatePricePerUnit, " & _
            " DiscountFromMinPriceToMax, SubmitOrderDateTime, PriceFromTime, PriceToTime) " & _
            "Select od.OrderDetailID, od.ProductID, od.OrderStatusID, od.SaleMode, odpt.CalculatePrice, od.Amount, ppg.PriceGroupID, " & _
            " ppg.AmountType, ppg.NPromotionBaseOn, ppg.NPromotionAmountTypeProduct, ppg.NextReceiptCouponVoucherTypeID, " & _
            " ppg.ProductAmount, ppg.PriceAmount, ppg.PercentDiscount, ppg.DiscountAmount, ppg.PriceType, " & _
            " ppg.BonusProductAmount, odpt.FoodMinimumPrice,  " & _
            " ppg.AllowOtherPromo as PromoAllowDiscount, ppg.AllowOtherPromoSameLV as PromoAllowDiscountSameLV,  " & _
            " ppg.PromotionProperty, od.DiscountAllow as OrderAllowDiscount,  " & _
            " od.ProductSetType, (odpt.CalculatePrice/ odpt.FoodAmount) as CalculatePricePerUnit,  " & _
            " ppg.DiscountFromMinPriceToMax, od.SubmitOrderDateTime, ppg.PriceFromTime, ppg.PriceToTime " & _
            "From OrderDetailFront od, PromotionPriceGroup ppg, OrderDetailPriceCalculateTemp odpt " & _
            " Where od.TransactionID = " & transID & _
            " AND od.ComputerID = " & comID & _
            " AND  " & _
            " (((od.OrderStatusID IN (" & strOrderStatusID & ")) AND (odpt.DiscountAllow = 1)) OR (od.OrderStatusID IN (" & strPaidOrderStatusID & "))) AND  " & _
            " od.PromotionNPriceID <> 0 AND od.PromotionNPriceID = ppg.PriceGroupID AND  " & _
            " od.OrderDetailID = odpt.OrderID AND od.TransactionID = odpt.TransactionID AND " & _
            " od.ComputerID = odpt.ComputerID AND ppg.AmountType <> 0 AND od.ProductSetType <> -1 AND  " & _
            " ppg.DiscountFromMinPriceToMax = 1 " & strSpecOrder & _
            " Order By DiscountFromMinPriceToMax, CalculatePricePerUnit DESC, CalculatePrice, OrderDetailID "
        dbUtil.sqlExecute(strSQL, objcnn)
        ' Reading in ID order returns the first batch followed by the second, each in its own sort
        ' order.
        strSQL = "Select * From NPromotionProductTemp" & comID & " Order By ID "
        Dim tblProduct As DataTable = dbUtil.List(strSQL, objcnn)

        ' The staging table is only needed for this call, so it is dropped once its rows are
        ' loaded into the DataTable.
        strSQL = "Drop Table If Exists NPromotionProductTemp" & comID & ";"
        dbUtil.sqlExecute(strSQL, objcnn)
        Return tblProduct
    End Function

    ''' <summary>
    ''' Lists the transaction's order lines with statuses 2, 1, 5, 7 or 6 that carry an N-promotion
    ''' with non-zero AmountType, together with the group's discount settings. Unlike the readers
    ''' above, it does not join the calculation temp table and does not exclude ProductSetType -1,
    ''' so it returns no calculated prices. Rows are sorted by ProductID.
    ''' </summary>
    Public Shared Function GetNPromotionProductInOrderTransaction(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, ByVal transID As Integer, ByVal comID As Integer) As DataTable
        Dim strSQL As String
        Dim strOrderStatus As String = "2, 1, 5, 7, 6"

        strSQL = "Select od.OrderDetailID, od.ProductID, od.OrderStatusID, od.Amount, od.ProductSetType, ppg.PriceGroupID, " & _
            " ppg.AmountType, ppg.ProductAmount, ppg.PriceAmount, ppg.PercentDiscount, ppg.DiscountAmount, " & _
            " ppg.AllowOtherPromo as PromoAllowDiscount, ppg.AllowOtherPromoSameLV as PromoAllowDiscountSameLV, od.DiscountAllow as OrderAllowDiscount " & _
            "From OrderDetailFront od, PromotionPriceGroup ppg  Where od.TransactionID = " & transID & _
            " AND od.ComputerID = " & comID & _
            " AND  " & _
            " od.OrderStatusID IN (" & strOrderStatus & ") AND od.PromotionNPriceID <> 0 AND  " & _
            " od.PromotionNPriceID = ppg.PriceGroupID AND ppg.AmountType <> 0 Order by ProductID "
        Return dbUtil.List(strSQL, objcnn)
    End Function


    ''' <summary>
    ''' Narrows a comma-separated list of price-group IDs to those belonging to a TypeID 2 group. An
    ''' ID qualifies if its own group is TypeID 2, or if it appears as a SubPriceGroupID under a
    ''' TypeID 2 parent in PromotionLevels. UNION removes an ID that qualifies both ways. A
    ''' malformed list throws from ToIDList.
    ''' </summary>
    Public Shared Function ListOnlyPricePromotion(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, ByVal groupOfPriceGroupID As String) As DataTable
        Dim strSQL As String
        Dim strPriceGroupIDList As String = ToIDList(groupOfPriceGroupID)

        strSQL = "Select PriceGroupID From PromotionPriceGroup Where PriceGroupID IN (" & strPriceGroupIDList & ") AND TypeID = 2 " & _
              " UNION Select pl.SubPriceGroupID as PriceGroupID From PromotionPriceGroup pg, PromotionLevels pl Where pg.PriceGroupID = pl.PriceGroupID AND " & _
              "pl.SubPriceGroupID IN (" & strPriceGroupIDList & ") AND pg.TypeID = 2 "
        Return dbUtil.List(strSQL, objcnn)
    End Function

    ''' <summary>
    ''' Returns the order lines the given member or coupon price group can apply to. First it finds
    ''' which products of the transaction are listed in PromotionDiscount for that group. Then it
    ''' unions four status branches that restrict lines by that product list or by the line's own
    ''' PromotionNPriceID.
    ''' </summary>
    Public Shared Function GetNPromotionMemberOrCouponFromOrderDetailVersion5(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, ByVal priceGroupID As Integer, ByVal transID As Integer, ByVal comID As Integer, ByVal strOrderID As String) As DataTable
        Dim i As Integer
        Dim strProductID As String
        Dim strSpecOrder As String

        ' Distinct product IDs shared between the group's PromotionDiscount rows and the
        ' transaction's order lines, narrowed to strOrderID when one is given.
        Dim strSQL As String = "Select Distinct pd.ProductID From PromotionDiscount pd, OrderDetailFront od Where pd.PriceGroupID = " & _
          priceGroupID & " AND pd.ProductID = od.ProductID AND  " & _
          "od.TransactionID = " & transID & " AND od.ComputerID = " & comID
        If strOrderID <> "" Then strSQL = strSQL & " AND od.OrderDetailID IN (" & ToIDList(strOrderID) & ") "
        Dim tblProduct As DataTable = dbUtil.List(strSQL, objcnn)

        ' The product list becomes SQL text for an IN clause. With no matches it is (-1), which
        ' keeps the SQL valid while tying the product filter to that placeholder. Otherwise each
        ' ID is followed by ", " and Mid strips the last two characters, so rows 12 and 15 give
        ' "12, 15, " and then "(12, 15)".
        If tblProduct.Rows.Count = 0 Then
            strProductID = "(-1)"
        Else
            strProductID = ""
            For i = 0 To tblProduct.Rows.Count - 1
                strProductID = strProductID & tblProduct.Rows(i)("ProductID") & ", "
            Next
            strProductID = "(" & Mid(strProductID, 1, Len(strProductID) - 2) & ")"
        End If

        If strOrderID <> "" Then
            strSpecOrder = " AND od.OrderDetailID IN (" & ToIDList(strOrderID) & ") "
        Else
            strSpecOrder = " "
        End If
        strSQL = "Select od.OrderDetailID, od.ProductID, od.OrderStatusID, odpt.CalculatePrice, od.Amount, ppg.PriceGroupID, " & _
          "  ppg.AmountType, ppg.ProductAmount, ppg.PriceAmount, ppg.PercentDiscount, ppg.DiscountAmount, odpt.FoodMinimumPrice, " & _
          "  ppg.AllowOtherPromo as PromoAllowDiscount, od.DiscountAllow as OrderAllowDiscount, od.ProductSetType " & _
          "From OrderDetailFront od, PromotionPriceGroup ppg, OrderDetailPriceCalculateTemp odpt " & _
          " Where od.TransactionID = " & transID & _
          " AND od.ComputerID = " & comID & _
          " AND  " & _
          " od.OrderStatusID IN (1) AND odpt.DiscountAllow = 1 AND od.ProductSetType <> -1 AND  " & _
          " ppg.PriceGroupID = " & priceGroupID & _
          " AND od.OrderDetailID = odpt.OrderID AND  " & _
          " od.TransactionID = odpt.TransactionID And od.ComputerID = odpt.ComputerID " & strSpecOrder
        ' After the block above strProductID is never empty, so this product filter is always
        ' applied to the status 1 branch.
        If strProductID <> "" Then
            strSQL = strSQL & " AND od.ProductID IN " & strProductID
        End If
        '--- neu la coupon, ta bo qua phan tinh khuyen mai gia, nhung neu la bonus thi duoc tinh vi gia cua bonus la gia 0VND
        strSQL = strSQL & " UNION Select od.OrderDetailID, od.ProductID, od.OrderStatusID, (od.Amount * od.Price) as CalculatePrice,  " & _
          " od.Amount, ppg.PriceGroupID, ppg.AmountType, ppg.ProductAmount, ppg.PriceAmount, ppg.PercentDiscount,  " & _
          " ppg.DiscountAmount, (od.Amount * od.MinimumPrice) as FoodMinimumPrice,  " & _
          " ppg.AllowOtherPromo as PromoAllowDiscount, od.DiscountAllow as OrderAllowDiscount, od.ProductSetType " & _
          "From OrderDetailFront od, PromotionPriceGroup ppg " & _
          " Where od.TransactionID = " & transID & _
          " AND od.ComputerID = " & comID & _
          " AND  " & _
          " od.OrderStatusID IN (6) AND od.DiscountAllow = 1 AND od.ProductSetType <> -1 AND  " & _
          " ppg.PriceGroupID = " & priceGroupID & strSpecOrder

        ' The same product filter is applied to the status 6 branch. The status 5 and 7/8 branches
        ' below use the product filter from neither check; they match lines whose
        ' PromotionNPriceID equals the group instead.
        If strProductID <> "" Then
            strSQL = strSQL & " AND od.ProductID IN " & strProductID
        End If
        ' Status 5 lines take their prices from the calculation temp table. Unlike the status 1
        ' branch, no DiscountAllow condition is applied.
        strSQL = strSQL & " UNION Select od.OrderDetailID, od.ProductID, od.OrderStatusID, odpt.CalculatePrice, od.Amount, " & _
          " ppg.PriceGroupID, ppg.AmountType, ppg.ProductAmount, ppg.PriceAmount, ppg.PercentDiscount, ppg.DiscountAmount,  " & _
          " odpt.FoodMinimumPrice,  " & _
          " ppg.AllowOtherPromo as PromoAllowDiscount, od.DiscountAllow as OrderAllowDiscount, od.ProductSetType " & _
          "From OrderDetailFront od, PromotionPriceGroup ppg, OrderDetailPriceCalculateTemp odpt " & _
          " Where od.TransactionID = " & transID & _
          " AND od.ComputerID = " & comID & _
          " AND  " & _
          " od.OrderStatusID IN (5) AND od.PromotionNPriceID = ppg.PriceGroupID AND ppg.PriceGroupID = " & priceGroupID & _
          " AND  " & _
          " od.OrderDetailID = odpt.OrderID AND od.TransactionID = odpt.TransactionID AND od.ComputerID = odpt.ComputerID AND  " & _
          " od.ProductSetType <> -1 "
        strSQL = strSQL & strSpecOrder
        ' Status 7 and 8 lines compute their prices from OrderDetailFront, like the status 6
        ' branch. The trailing Order by ProductID sorts the whole four-part union.
        strSQL = strSQL & " UNION Select od.OrderDetailID, od.ProductID, od.OrderStatusID, (od.Amount * od.Price) as CalculatePrice, od.Amount,  " & _
          "  ppg.PriceGroupID, ppg.AmountType, ppg.ProductAmount, ppg.PriceAmount, ppg.PercentDiscount, ppg.DiscountAmount,  " & _
          "  (od.Amount * od.MinimumPrice) as FoodMinimumPrice,  " & _
          "  ppg.AllowOtherPromo as PromoAllowDiscount, od.DiscountAllow as OrderAllowDiscount, od.ProductSetType " & _
          "From OrderDetailFront od, PromotionPriceGroup ppg " & _
          " Where od.TransactionID = " & transID & _
          " AND od.ComputerID = " & comID & _
          " AND  " & _
          " od.OrderStatusID IN (7,8) AND od.PromotionNPriceID = ppg.PriceGroupID AND ppg.PriceGroupID = " & priceGroupID & _
          " AND  od.ProductSetType <> -1 "
        strSQL = strSQL & strSpecOrder & " Order by ProductID "
        Return dbUtil.List(strSQL, objcnn)
    End Function

    ''' <summary>
    ''' Validates and normalizes a comma-separated ID list before it is placed into SQL. Each part
    ''' is trimmed and parsed as a Long with the invariant culture, then written back out, so " 7
    ''' ,08" becomes "7, 8". An empty string, a trailing comma or any non-integer part throws
    ''' ArgumentException. This is why callers check strOrderID &lt;&gt; "" before calling.
    ''' </summary>
    Private Shared Function ToIDList(ByVal strIDList As String) As String
        Dim ids As New List(Of String)
        For Each part As String In strIDList.Split(","c)
            Dim id As Long
            If Not Long.TryParse(part.Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, id) Then
                Throw New ArgumentException("The ID list must contain comma-separated integers.", "strIDList")
            End If
            ids.Add(id.ToString(CultureInfo.InvariantCulture))
        Next
        Return String.Join(", ", ids)
    End Function

#End Region


#End Region

#Region "Insert function"

#End Region

#Region "Update function"

#End Region

#Region "Delete function"

#End Region

End Class
