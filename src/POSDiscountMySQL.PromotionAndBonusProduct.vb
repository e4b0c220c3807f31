' Builds and runs MySQL statements for price promotions, discount promotions, bonus products and
' next-receipt coupons. Every method is a shared helper that splices its arguments straight into
' SQL text, then runs it through the given CDBUtil on the caller's connection: List for reads,
' sqlExecute for writes. Reads return a DataTable and writes return sqlExecute's result. Several
' methods take comma-separated ID lists or preformatted date strings, which are inserted verbatim,
' so callers must build those pieces already in SQL form. The NBonus temp-record methods share the
' OrderNBonusPromotionRecordTemp table, keyed by transaction and computer: rows are inserted per
' promotion, read back joined to their price group, and deleted per transaction or discount type.
Imports POSTypeClass.clsLanguageUtil
Imports POSTypeClass.POSProductTypeClass
Imports POSMySQL.POSControl
Imports POSMySQL.POSControl.CDBUtil
Imports POSTypeClass.POSDiscountTypeClass
Imports pRoMiSeUtil.pRoMiSeUtil
Imports POSDBSQLFront
Imports FrontUtil.clsUtilData
Imports POSMySQL.POSDiscountMySQL
Imports System.Windows.Forms
Imports FrontDisplayDevice

Friend Partial Class POSDiscountMySQL
    ''' <summary>
    ''' Adds deltas to a temp calculation row rather than overwriting it, so calling twice with the
    ''' same values adds them twice; addPrice goes into both CalculatePrice and FoodTotalPrice. For
    ''' example, CalculatePrice 100 with addPrice 20 becomes 120. The rounding update runs after the
    ''' increment so it works from the new totals. The returned count comes from the increment only.
    ''' </summary>
    Public Shared Function UpdatePriceAndAmountInOrderDetailPriceCalculateTemp(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal objTrans As MySql.Data.MySqlClient.MySqlTransaction, ByVal orderID As Integer, ByVal transID As Integer, ByVal transComID As Integer, ByVal addAmount As Decimal, ByVal addPrice As Decimal, ByVal addRetailPrice As Decimal) As Integer
        Dim sql As String
        sql = "Update OrderDetailPriceCalculateTemp Set CalculatePrice = CalculatePrice + " & addPrice & _
                ", FoodAmount = FoodAmount + " & addAmount & ", FoodTotalPrice = FoodTotalPrice + " & addPrice & _
                ", FoodRetailPrice = FoodRetailPrice + " & addRetailPrice & " " & _
                "Where OrderID = " & orderID & " AND TransactionID = " & transID & _
                " AND ComputerID = " & transComID
        Dim result As Integer = dbUtil.sqlExecute(sql, objCnn, objTrans)
        UpdateRoundingPriceInOrderDetailPriceCalculateTemp(dbUtil, objCnn, transID, transComID, orderID)
        Return result
    End Function

    ''' <summary>
    ''' Thin wrapper that asks ListDiscountPromotion for link type 1 with the member group as the
    ''' link ID. The staff, voucher and coupon wrappers below differ only in the type number and
    ''' link ID they pass.
    ''' </summary>
    Public Shared Function GetMemberPromotion(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal memberGroupID As Integer, ByVal saleDate As Date) As DataTable
        Return ListDiscountPromotion(dbUtil, objCnn, 1, memberGroupID, saleDate)
    End Function

    Public Shared Function GetStaffPromotion(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal staffRoleID As Integer, ByVal saleDate As Date) As DataTable
        Return ListDiscountPromotion(dbUtil, objCnn, 3, staffRoleID, saleDate)
    End Function

    Public Shared Function GetVoucherPromotion(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal voucherTypeID As Integer, ByVal saleDate As Date) As DataTable
        Return ListDiscountPromotion(dbUtil, objCnn, 5, voucherTypeID, saleDate)
    End Function

    Public Shared Function GetCouponPromotion(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal couponTypeID As Integer, ByVal saleDate As Date) As DataTable
        Return ListDiscountPromotion(dbUtil, objCnn, 4, couponTypeID, saleDate)
    End Function

    ''' <summary>
    ''' Joins price groups to PromotionLink on PriceGroupID and keeps only groups that are
    ''' activated, not deleted, non-golf, of the requested TypeID, and valid on saleDate. The date
    ''' window is inclusive at both ends, and a null PriceToDate means no end date. Results come
    ''' back in ascending PriceGroupID order.
    ''' </summary>
    Private Shared Function ListDiscountPromotion(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal linkTypeID As Integer, ByVal linkID As Integer, ByVal saleDate As Date) As DataTable
        Dim tempStrSaleDate As String
        Dim sql As String
        tempStrSaleDate = pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(saleDate)
        sql = "SELECT ppg.* FROM PromotionPriceGroup ppg, PromotionLink pl " & _
                "Where  PriceFromDate <= " & tempStrSaleDate & " AND  " & _
                "(PriceToDate >= " & tempStrSaleDate & " OR PriceToDate Is Null) AND  Activated = 1 AND Deleted = 0 " & _
                "AND GolfPromo = 0 AND TypeID = " & linkTypeID & " AND  pl.LinkID = " & linkID & _
                " AND ppg.PriceGroupID = pl.PriceGroupID  Order by PriceGroupID "
        Return dbUtil.List(sql, objCnn)
    End Function

    ''' <summary>
    ''' groupOfOrderID is spliced into an IN clause, so it must be a non-empty comma-separated list
    ''' of order detail IDs. Distinct collapses lines that share product, sale mode, retail price
    ''' and discount flag into one row.
    ''' </summary>
    Public Shared Function GetProductIDFromOrderDetailForReCalculatePricePromotion(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal groupOfOrderID As String) As DataTable
        Dim sql As String
        sql = "Select Distinct ProductID, SaleMode, RetailPrice, DiscountAllow From OrderDetailFront " & _
                "Where TransactionID = " & transID & " AND ComputerID = " & transComID & _
                " AND OrderDetailID IN (" & groupOfOrderID & ")"
        Return dbUtil.List(sql, objCnn)
    End Function

    ''' <summary>
    ''' Overwrites the line's price, discount flag and both promotion IDs in one statement.
    ''' submitDateTime is inserted without quoting, so the caller must pass a ready-made SQL
    ''' date-time literal, or NULL.
    ''' </summary>
    Public Shared Function UpdatePricePromotionInOrderDetailWhenSubmitOrder(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, _
                                            ByVal transID As Integer, ByVal transComID As Integer, ByVal orderID As Integer, _
                                            ByVal price As Decimal, ByVal discountAllow As Integer, ByVal promoID As Integer, ByVal nPromoID As Integer, _
                                            ByVal submitDateTime As String) As Integer
        Dim sql As String
        sql = "Update OrderDetailFront Set Price = " & price & ", " & _
                "DiscountAllow = " & discountAllow & ", " & _
                "PromotionPriceID = " & promoID & ", PromotionNPriceID = " & nPromoID & ", " & _
                "SubmitOrderDateTime = " & submitDateTime & " " & _
                "Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND OrderDetailID = " & orderID
        Return dbUtil.sqlExecute(sql, objCnn)
    End Function

    ''' <summary>
    ''' Collects candidate price group IDs from two sources, then keeps only the type-2 groups that
    ''' are active, non-golf, not deleted and valid on promoDate. The first source is
    ''' PromotionDiscount. The second is PromotionProducts rows that carry a non-zero amount or
    ''' percent. Rows are sorted with the highest PriceGroupID first.
    ''' </summary>
    Public Shared Function GetPricePromotion(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, _
                                                ByVal productID As Integer, ByVal saleMode As Integer, ByVal promoDate As Date) As DataTable
        Dim sql As String
        Dim rst As DataTable
        Dim iLoop As Integer
        Dim arrString As String
        sql = "Select Distinct PriceGroupID From PromotionDiscount Where ProductID = " & productID
        ' When the shared sale-mode switch is on, rows with SaleMode 0 match every sale mode,
        ' alongside rows for the exact mode requested.
        If POSDiscountHasSaleMode = True Then
            sql = sql & " AND (SaleMode = 0 OR SaleMode = " & saleMode & ") "
        End If
        rst = dbUtil.List(sql, objCnn)
        arrString = ""
        If rst.Rows.Count > 0 Then
            For iLoop = 0 To rst.Rows.Count - 1
                ' Each ID is followed by ", ", so two IDs give "7, 9, ". The same ID may appear in
                ' both sources, which the IN clause tolerates.
                arrString = arrString & rst.Rows(iLoop)("PriceGroupID") & ", "
            Next
        End If

        'Select from PromotionProducts
        sql = "Select Distinct PriceGroupID From PromotionProducts " & _
                "Where ProductID = " & productID & " AND ((DiscountAmount <> 0) OR (DiscountPercent <> 0))"
        If POSDiscountHasSaleMode = True Then
            sql = sql & " AND (SaleMode = 0 OR SaleMode = " & saleMode & ") "
        End If
        rst = dbUtil.List(sql, objCnn)
        If rst.Rows.Count > 0 Then
            For iLoop = 0 To rst.Rows.Count - 1
                arrString = arrString & rst.Rows(iLoop)("PriceGroupID") & ", "
            Next
        End If
        ' Mid trims the final two characters, turning "7, 9, " into "7, 9". When neither source
        ' yields an ID, an empty DataTable with no columns is returned instead of running the main
        ' query.
        If Trim(arrString) <> "" Then
            arrString = " AND PriceGroupID IN (" & Mid(arrString, 1, Len(arrString) - 2) & ") "
        Else
            Return New DataTable
        End If
        sql = "SELECT * FROM PromotionPriceGroup " & _
                "Where  PriceFromDate <= " & pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(promoDate) & " AND  " & _
                "(PriceToDate >= " & pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(promoDate) & " OR PriceToDate Is Null) AND  " & _
                "Activated = 1 " & arrString & " AND GolfPromo = 0 AND TypeID = 2 AND Deleted = 0 " & _
                " Order by PriceGroupID DESC "
        Return dbUtil.List(sql, objCnn)
    End Function

    ''' <summary>
    ''' Returns the PromotionProducts rows for one product in one price group. When the sale-mode
    ''' switch is on, the query may return both a SaleMode-0 row and an exact-mode row.
    ''' </summary>
    Public Shared Function GetPricePromotionDetailForEachProduct(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, _
                                                        ByVal promoID As Integer, ByVal productID As Integer, ByVal saleMode As Integer) As DataTable
        Dim sql As String
        Dim rst As DataTable
        Dim iLoop As Integer
        sql = "Select * From PromotionProducts Where ProductID = " & productID & " AND PriceGroupID = " & promoID
        If POSDiscountHasSaleMode = True Then
            sql = sql & " AND (SaleMode = " & saleMode & " OR SaleMode = 0) "
        End If
        rst = dbUtil.List(sql, objCnn)
        ' With two or more rows, every row whose SaleMode differs from the requested mode is
        ' dropped, including SaleMode 0 rows. If none match exactly, this leaves an empty table. A
        ' single row is returned as is, whatever its SaleMode.
        If rst.Rows.Count > 1 Then
            ' The For bound is fixed at the starting count, so after removals the Exit For check
            ' stops the index from running past the shrunken table.
            For iLoop = 0 To rst.Rows.Count - 1
                If iLoop = rst.Rows.Count Then Exit For
                If rst.Rows(iLoop)("SaleMode") <> saleMode Then
                    ' Decrementing after RemoveAt makes the next pass re-read the same index,
                    ' which now holds the following row. For example, with rows [0, 2] and
                    ' saleMode 2, row 0 is removed and the index returns to 0. The remaining row
                    ' with mode 2 is kept, and the index reaching count 1 exits the loop.
                    rst.Rows.RemoveAt(iLoop)
                    iLoop -= 1
                End If
            Next
        End If
        Return rst
    End Function

    ''' <summary>
    ''' Undoes one use of a voucher on a given computer. Returns 0 without touching the database
    ''' when no matching voucher row exists.
    ''' </summary>
    Public Shared Function DeleteUseVoucherCoupon(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, _
                                                    ByVal voucherTypeID As Integer, ByVal voucherID As Integer, ByVal comID As Integer) As Integer
        Dim rst As DataTable
        Dim sql As String
        sql = "Select Used From Vouchers Where VoucherID = " & voucherID & " AND VoucherTypeID = " & voucherTypeID & _
                " AND  ComputerID = " & comID
        rst = dbUtil.List(sql, objCnn)
        If rst.Rows.Count = 0 Then Return 0
        ' A use count of 1 or less removes the row entirely, while a higher count is decremented
        ' and stamped with the current time. For example, Used 3 becomes 2, and Used 1 is deleted.
        If rst.Rows(0)("Used") <= 1 Then
            sql = "Delete From Vouchers Where  VoucherID = " & voucherID & " AND VoucherTypeID = " & voucherTypeID & _
                    " AND  ComputerID = " & comID
        ElseIf rst.Rows(0)("Used") > 1 Then
            sql = "Update Vouchers Set Used = Used - 1 , UpdateDate = " & _
                    pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(Now) & " Where VoucherID = " & voucherID & _
                    " AND VoucherTypeID = " & voucherTypeID & " AND  ComputerID = " & comID
        End If
        Return dbUtil.sqlExecute(sql, objCnn)
    End Function

    ''' <summary>
    ''' Returns the next CreateID for the transaction as the current maximum plus one. For example,
    ''' existing IDs 1, 2 and 4 give 5. With no rows, MAX yields NULL, so numbering starts at 1.
    ''' </summary>
    Public Shared Function GetNewCreateNextReceiptCouponID(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, _
                                                            ByVal transID As Integer, ByVal comID As Integer) As Integer
        Dim sql As String
        Dim rst As DataTable
        sql = "Select Max(CreateID) + 1 as NewID From OrderCreateCouponVoucherFront Where TransactionID = " & _
                transID & " AND ComputerID = " & comID
        rst = dbUtil.List(sql, objCnn)
        If rst.Rows.Count = 0 Then Return 1
        If Not IsDBNull(rst.Rows(0)("NewID")) Then
            Return rst.Rows(0)("NewID")
        Else
            Return 1
        End If
    End Function

    ''' <summary>
    ''' Creates a placeholder row with an empty voucher number, TypeID 0 and no expiry. The CreateID
    ''' should come from GetNewCreateNextReceiptCouponID to avoid reusing an ID within the
    ''' transaction.
    ''' </summary>
    Public Shared Function InsertNextReceiptCouponVoucherDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, _
                                                                ByVal transID As Integer, ByVal comID As Integer, ByVal createID As Integer, _
                                                                ByVal voucherTypeID As Integer, ByVal fromPromoID As Integer) As Integer
        Dim sql As String
        'insert new Record in to
        sql = "Insert INTO OrderCreateCouponVoucherFront(TransactionID, ComputerID, CreateID, VoucherTypeID, CreateVoucherNo, " & _
                "TypeID, ExpireDate, CreateFromPromotionID) VALUES(" & _
                transID & ", " & comID & ", " & createID & ", " & voucherTypeID & ", '', 0, NULL, " & fromPromoID & ")"
        Return dbUtil.sqlExecute(sql, objCnn)
    End Function

    ''' <summary>
    ''' Removes the coupon/voucher creation rows produced by the listed promotions.
    ''' groupOfFromPromoID must be a non-empty comma-separated ID list.
    ''' </summary>
    Public Shared Function DeleteNextReceiptCouponVoucherDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, _
                                                                ByVal transID As Integer, ByVal comID As Integer, ByVal groupOfFromPromoID As String) As Integer
        Dim sql As String
        sql = "Delete From OrderCreateCouponVoucherFront Where TransactionID = " & transID & _
               " AND ComputerID = " & comID & " AND  CreateFromPromotionID In (" & groupOfFromPromoID & ") "
        Return dbUtil.sqlExecute(sql, objCnn)
    End Function

    ''' <summary>
    ''' Same delete as the overload above, but run inside the caller's transaction so it commits or
    ''' rolls back with the other statements.
    ''' </summary>
    Public Shared Function DeleteNextReceiptCouponVoucherDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, ByVal objTrans As MySql.Data.MySqlClient.MySqlTransaction, _
                                                                ByVal transID As Integer, ByVal comID As Integer, ByVal groupOfFromPromoID As String) As Integer
        Dim sql As String
        sql = "Delete From OrderCreateCouponVoucherFront Where TransactionID = " & transID & _
               " AND ComputerID = " & comID & " AND  CreateFromPromotionID In (" & groupOfFromPromoID & ") "
        Return dbUtil.sqlExecute(sql, objCnn, objTrans)
    End Function

    ''' <summary>
    ''' With no promotion filter, this overload clears every creation row for the transaction on
    ''' that computer.
    ''' </summary>
    Public Shared Function DeleteNextReceiptCouponVoucherDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, _
                                                               ByVal transID As Integer, ByVal comID As Integer) As Integer
        Dim sql As String
        sql = "Delete From OrderCreateCouponVoucherFront Where TransactionID = " & transID & _
               " AND ComputerID = " & comID
        Return dbUtil.sqlExecute(sql, objCnn)
    End Function

    ''' <summary>
    ''' Finds order lines tied to any of the listed N-promotions, limited to order status IDs 5, 8
    ''' and 7. ProductSetType is returned alongside each ID so callers can tell the kinds of line
    ''' apart.
    ''' </summary>
    Public Shared Function GetOrderIDOfBonusOrderInTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, _
                                                                ByVal transID As Integer, ByVal comID As Integer, ByVal groupOfNPromoID As String) As DataTable
        Dim sql As String
        sql = "Select OrderDetailID, ProductSetType From OrderDetailFront Where TransactionID = " & transID & _
               " AND ComputerID = " & comID & " AND  OrderStatusID IN (" & 5 & ", " & _
               8 & ", " & 7 & ") AND  PromotionNPriceID In (" & groupOfNPromoID & ") "
        Return dbUtil.List(sql, objCnn)
    End Function

    ''' <summary>
    ''' Each level row is joined to its sub price group, and sub groups marked deleted are left out.
    ''' Ordering by PromotionLevelEnd descending puts the highest level range first.
    ''' </summary>
    Public Shared Function GetNPromotionLevel(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, _
                                                ByVal priceGroupID As Integer) As DataTable
        Dim sql As String
        sql = "Select pl.PromotionLevelStart, pl.PromotionLevelEnd, pl.AppliedOnlyInCurrentLevel, ppg.* " & _
                "From PromotionLevels pl, PromotionPriceGroup ppg Where pl.PriceGroupID = " & priceGroupID & _
                " AND pl.SubPriceGroupID = ppg.PriceGroupID AND  ppg.Deleted = 0 Order By pl.PromotionLevelEnd DESC "
        Return dbUtil.List(sql, objCnn)
    End Function

    ''' <summary>
    ''' An empty groupOfDiscountType leaves no extra filter, so every temp record for the
    ''' transaction is deleted. Otherwise, only rows whose DiscountType is in the list are deleted.
    ''' </summary>
    Public Shared Function DeleteNBonusPromoRecordTemp(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, _
                                                        ByVal transID As Integer, ByVal transComID As Integer, _
                                                        ByVal groupOfDiscountType As String) As Integer
        Dim sql As String
        If groupOfDiscountType <> "" Then
            groupOfDiscountType = " AND DiscountType IN (" & groupOfDiscountType & ") "
        End If
        sql = "Delete From OrderNBonusPromotionRecordTemp Where TransactionID = " & transID & _
                " AND ComputerID = " & transComID & groupOfDiscountType
        Return dbUtil.sqlExecute(sql, objCnn)
    End Function

    ''' <summary>
    ''' Stores the enum both as its integer value and as a two-letter name. Any enum value not
    ''' listed here is stored with an empty name.
    ''' </summary>
    Public Shared Function InsertNBonusPromoRecordTemp(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, _
                                                        ByVal transID As Integer, ByVal transComID As Integer, ByVal dType As POSTypeClass.DiscountType, _
                                                        ByVal bonusNPromoID As Integer, ByVal promoAmountType As Integer) As Integer
        Dim sql As String
        Dim dTypeName As String
        Select Case dType
            Case POSTypeClass.DiscountType.PromoPrice
                dTypeName = "Pr"
            Case POSTypeClass.DiscountType.Coupon
                dTypeName = "Co"
            Case POSTypeClass.DiscountType.Voucher
                dTypeName = "Vo"
            Case POSTypeClass.DiscountType.Member
                dTypeName = "Me"
            Case POSTypeClass.DiscountType.Staff
                dTypeName = "St"
            Case POSTypeClass.DiscountType.Others
                dTypeName = "Ot"
            Case Else
                dTypeName = ""
        End Select
        sql = "Insert INTO OrderNBonusPromotionRecordTemp(TransactionID, ComputerID, DiscountType, " & _
                "DiscountTypeName, BonusNPromoID, PromoAmountType) VALUES(" & _
                transID & ", " & transComID & ", " & CType(dType, Integer) & ", '" & _
                ReplaceSuitableStringForSQL(dTypeName) & "', " & bonusNPromoID & ", " & promoAmountType & ")"
        Return dbUtil.sqlExecute(sql, objCnn)
    End Function

    ''' <summary>
    ''' The inner join to PromotionPriceGroup adds each promotion's time window and drops temp
    ''' records whose BonusNPromoID has no price group. An empty onlyPriceGroupID returns all
    ''' records for the transaction, in insertion (RecordID) order.
    ''' </summary>
    Public Shared Function GetNBonusPromoRecordTempData(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, _
                                                        ByVal transID As Integer, ByVal transComID As Integer, _
                                                        ByVal onlyPriceGroupID As String) As DataTable
        Dim sql As String
        Dim rst As DataTable
        Dim strBonusNPromotionID As String
        If onlyPriceGroupID <> "" Then
            strBonusNPromotionID = " AND b.BonusNPromoID IN (" & onlyPriceGroupID & ") "
        Else
            strBonusNPromotionID = " "
        End If
        sql = "Select * From OrderNBonusPromotionRecordTemp Where TransactionID = " & transID & _
                " AND ComputerID = " & transComID & " Order By RecordID "
        ' This assignment replaces the plain select built just above, so only the joined query
        ' runs.
        sql = "Select b.*, pg.PriceFromTime, pg.PriceToTime From OrderNBonusPromotionRecordTemp b, PromotionPriceGroup pg " & _
           "Where TransactionID = " & transID & _
           " AND ComputerID = " & transComID & " AND  b.BonusNPromoID = pg.PriceGroupID " & strBonusNPromotionID & _
           " Order By RecordID "
        rst = dbUtil.List(sql, objCnn)
        Return rst
    End Function

    ''' <summary>
    ''' Lists the distinct, non-deleted departments that contain bonus products for the promotion.
    ''' The department name column is chosen by the language ID.
    ''' </summary>
    Public Shared Function GetBonusProductDept(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, _
                                                ByVal promoPriceID As Integer, ByVal shopID As Integer, ByVal langIDForProductDeptName As Integer) As DataTable
        Dim tempDeptNameString As String
        Dim sql As String
        Dim productGroupID As String
        tempDeptNameString = POSProductSQL.StringForProductDeptNameInSQLStatement(langIDForProductDeptName)
        productGroupID = POSProductSQL.GetProductGroupFromProductLevelLinkGroup(dbUtil, objCnn, shopID)
        ' If no product groups are linked to the shop level, the filter falls back to groups whose
        ' ProductLevelID equals shopID. Otherwise it restricts to the linked group IDs.
        If productGroupID = "" Then
            productGroupID = " AND pg.ProductLevelID = " & shopID & " "
        Else
            productGroupID = " AND pg.ProductGroupID IN (" & productGroupID & ") "
        End If
        sql = "Select Distinct pd.ProductDeptID as DeptID, pd.ProductDeptCode as DeptCode, " & _
               tempDeptNameString & " as DeptName From Products p, PromotionBonusProduct pbp, " & _
               "ProductDept pd, ProductGroup pg Where pbp.PriceGroupID = " & promoPriceID & " AND pbp.ProductID = p.ProductID AND  " & _
               "pd.Deleted = 0 AND p.ProductDeptID = pd.ProductDeptID AND  pd.ProductGroupID = pg.ProductGroupID " & _
               productGroupID & _
               "Order by ProductDeptOrdering, DeptName ASC "
        Return dbUtil.List(sql, objCnn)
    End Function

    ''' <summary>
    ''' In this variant, every bonus product receives the same discount amount and percent, taken
    ''' from the price group, and AmountOrPercent is fixed at 0. saleDate is spliced unquoted, so it
    ''' must already be a SQL date literal.
    ''' </summary>
    Public Shared Function GetBonusProductNameVersion5(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, _
                                                        ByVal promoPriceID As Integer, ByVal deptID As Integer, ByVal saleDate As String) As DataTable
        Dim sql As String
        'BonusProductAmount: tiền giảm cho phần thưởng, BonusProductDiscountPercent: % giảm cho phần thưởng, 
        'BonusProductDiscountAmount: tiền giảm trừ vào tiền gốc cho phần thưởng,
        sql = "Select p.*, ppg.BonusProductDiscountAmount as DiscountAmount, " & _
               " ppg.BonusProductDiscountPercent as DiscountPercent, 0 as AmountOrPercent " & _
               "From Products p, PromotionPriceGroup ppg, PromotionBonusProduct pbp " & _
               "Where pbp.PriceGroupID = " & promoPriceID & " AND pbp.ProductID = p.ProductID AND  " & _
               "ppg.PriceGroupID = pbp.PriceGroupID AND p.Deleted = 0 AND p.ProductDeptID = " & deptID & _
               " AND  (p.ProductExpireDateTime >= " & saleDate & " OR p.ProductExpireDateTime IS NULL) " & _
               "Order by p.ProductOrdering, p.ProductName ASC "
        Return dbUtil.List(sql, objCnn)
    End Function

    ''' <summary>
    ''' Unlike Version5, the discount amount, percent and AmountOrPercent come from each
    ''' PromotionBonusProduct row, so bonus products in one promotion can carry different discounts.
    ''' The expiry rule matches: a null expiry means the product never expires.
    ''' </summary>
    Public Shared Function GetBonusProductNameVersion6(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, _
                                                        ByVal promoPriceID As Integer, ByVal deptID As Integer, ByVal saleDate As String) As DataTable
        Dim sql As String
        sql = "Select p.*, pbp.DiscountAmount, pbp.DiscountPercent, pbp.AmountOrPercent " & _
               "From Products p, PromotionBonusProduct pbp " & _
               "Where pbp.PriceGroupID = " & promoPriceID & " AND pbp.ProductID = p.ProductID AND p.Deleted = 0 AND  " & _
               "p.ProductDeptID = " & deptID & " AND (p.ProductExpireDateTime >= " & saleDate & _
               " OR p.ProductExpireDateTime IS NULL) Order by p.ProductOrdering, p.ProductName ASC "
        Return dbUtil.List(sql, objCnn)
    End Function

    ''' <summary>
    ''' Detaches order lines from the given N-promotion by setting their ID to 0. The lines
    ''' themselves and their prices are left unchanged.
    ''' </summary>
    Public Shared Function ResetNPromoPriceIDInOrderDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, _
                                                        ByVal promoPriceID As Integer, ByVal transID As Integer, ByVal comID As Integer) As Integer
        Dim sql As String
        sql = "Update OrderDetailFront Set PromotionNPriceID = 0 " & _
                "Where PromotionNPriceID = " & promoPriceID & _
                " AND TransactionID = " & transID & " AND  ComputerID = " & comID
        Return dbUtil.sqlExecute(sql, objCnn)
    End Function

    ''' <summary>
    ''' Uses the same shop product-group filter as GetBonusProductDept. It yields one row per
    ''' matching bonus product, each carrying the same BonusProductAmount from the shared price
    ''' group, and no rows when the promotion has no eligible products.
    ''' </summary>
    Public Shared Function GetBonusProductAddAmountDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySql.Data.MySqlClient.MySqlConnection, _
                                                ByVal promoPriceID As Integer, ByVal shopID As Integer) As DataTable
        Dim sql As String
        Dim productGroup As String
        productGroup = POSProductSQL.GetProductGroupFromProductLevelLinkGroup(dbUtil, objCnn, shopID)
        If productGroup = "" Then
            productGroup = " AND pg.ProductLevelID = " & shopID & " "
        Else
            productGroup = " AND pg.ProductGroupID IN (" & productGroup & ") "
        End If
        sql = "Select ppg.BonusProductAmount " & _
                "From Products p, PromotionBonusProduct pbp, PromotionPriceGroup ppg, " & _
                "ProductDept pd, ProductGroup pg Where pbp.PriceGroupID = " & promoPriceID & " AND pbp.ProductID = p.ProductID AND  " & _
                "p.Deleted = 0 AND ppg.PriceGroupID = pbp.PriceGroupID AND p.ProductDeptID = pd.ProductDeptID AND  " & _
                "pd.ProductGroupID = pg.ProductGroupID " & productGroup
        Return dbUtil.List(sql, objCnn)
    End Function

End Class
