' Shared MySQL helpers for coupons, vouchers and promotion order lines. Each one builds a SQL
' string and runs it through the CDBUtil passed in, on the given connection.
' InsertUpdateUseStatusVoucherCoupon writes use counts per computer, and GetCouponVoucherDetail
' sums them when it expands a voucher ID range into a scratch table. Coupon selection calls
' TestPromotionHasOrderDiscount, which reads the OrderDetailPriceCalculateTemp rows of a
' transaction, so no coupon qualifies unless those rows exist for that transaction and computer.
' GetOrderIDCanUseThisPromotion returns the matching order lines as a comma list.
Imports System.Text.RegularExpressions
Imports MySql.Data.MySqlClient
Imports POSMySQL
Imports POSMySQL.POSControl
Imports pRoMiSeStaffQueue
Imports pRoMiSeProgramProperty
Imports POSDBSQLFront
Imports POSTypeClass
Imports pRoMiSeUtil
Imports FrontUtil

Partial Friend Class POSDiscountMySQL

    ''' <summary>
    ''' Returns VoucherDetail columns plus a 0/1 Used flag for every voucher ID from fromID to toID
    ''' inclusive. The range is first written into a temporary table and then joined back. If fromID
    ''' is greater than toID, no IDs are generated and the result is empty.
    ''' </summary>
    Private Shared Function GetCouponVoucherDetail(
        ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection _
        , ByVal voucherTypeID As Integer, ByVal fromID As Integer, ByVal toID As Integer, ByVal posComID As Integer _
        , ByVal linkTypeID As Integer, ByVal saleDate As Date) As DataTable

        Dim strDate As String = FormatDateForMySQL(saleDate)

        '--------------------------------
        'Get Voucher Use
        Dim strSQL As String = "Drop Table If Exists VoucherUse" & posComID & ";"
        ' The scratch table name carries posComID, so each computer gets its own table. Dropping
        ' it first clears rows left by an earlier call that never reached the final drop.
        dbUtil.sqlExecute(strSQL, objCnn)

        ' Holds one row per ID in the range, with Used reduced to 0 or 1.
        strSQL = "Create Table If Not Exists VoucherUse" & posComID & " (VoucherID int NOT NULL, " _
            & " VoucherTypeID int NOT NULL, Used int NOT NULL); "
        dbUtil.sqlExecute(strSQL, objCnn)

        'Get Voucher Detail & Calculate Used
        strSQL = "Select VoucherID, VoucherTypeID, Sum(Used) as Used From Vouchers" _
            & " Where VoucherTypeID = " & voucherTypeID _
            & " AND VoucherID >= " & fromID _
            & " AND  VoucherID <= " & toID _
            & " Group by VoucherID, VoucherTypeID Order by VoucherID "
        ' Used is summed across all computers' rows for the same voucher. The ORDER BY VoucherID
        ' is required, because the walk below moves through these rows in step with the ID loop.
        Dim dtbUse As DataTable = dbUtil.List(strSQL, objCnn)

        ' k is a cursor into dtbUse. It advances only when the current id matches its row, so an
        ' id with no row gets 0. Example: fromID 1 and toID 4, with rows (2, Used 3) and (4, Used
        ' 0), give flags 0, 1, 0, 0.
        Dim k As Integer = 0
        Dim id, canUse As Integer
        For id = fromID To toID
            If k = dtbUse.Rows.Count Then
                canUse = 0
            ElseIf id = dtbUse.Rows(k)("VoucherID") Then
                If IsDBNull(dtbUse.Rows(k)("Used")) Then
                    canUse = 0
                ElseIf dtbUse.Rows(k)("Used") <= 0 Then
                    canUse = 0
                Else
                    canUse = 1
                End If
                k = k + 1
            Else
                canUse = 0
            End If

            ' Each ID gets its own INSERT, so a range of n IDs costs n round trips.
            strSQL = "Insert INTO VoucherUse" & posComID _
                & "(VoucherID, VoucherTypeID, Used) VALUES(" _
                & id & ", " & voucherTypeID & ", " & canUse & ") "
            dbUtil.sqlExecute(strSQL, objCnn)
        Next id


        Select Case linkTypeID
            Case 4
                strSQL = " v.VoucherID as CouponID, v.VoucherTypeID as CouponTypeID, vd.VoucherHeader as CouponHeader, " _
                    & " ppg.DiscountAmount as DiscountAmount, ppg.PercentDiscount as DiscountPercent "
            Case 5
                strSQL = " v.VoucherID as VoucherID, v.VoucherTypeID as VoucherTypeID, vd.VoucherHeader as VoucherHeader, " _
                    & " ppg.DiscountAmount as VoucherAmount, ppg.PercentDiscount as VoucherPercent "
        End Select
        strSQL = "Select " & strSQL & ", ppg.PriceGroupID, vd.ExpireDate, ppg.Activated, v.Used as Used, " _
            & " ppg.AmountType, ppg.AllowOtherPromo, ppg.AllowOtherPromoSameLV, ppg.OverPrice, vd.SoldVoucher, " _
            & " vd.ReuseCoupon, ppg.PriceFromDate, ppg.PriceToDate, ppg.PriceFromTime, ppg.PriceToTime, " _
            & " ppg.WeeklyString, ppg.MonthlyString From VoucherDetail vd, VoucherUse" & posComID _
            & " v, PromotionPriceGroup ppg, PromotionLink pl Where " _
            & " v.VoucherTypeID = vd.VoucherTypeID AND pl.LinkID = vd.VoucherTypeID AND " _
            & " ppg.TypeID = " & linkTypeID & " AND ppg.PriceGroupID = pl.PriceGroupID AND " _
            & " ppg.PriceFromDate <= " & strDate & " AND " _
            & " (ppg.PriceToDate >= " & strDate & " OR ppg.PriceToDate Is Null )"

        ' Link type 4 gives the ID, type and header columns coupon aliases, and type 5 gives them
        ' voucher aliases.
        Select Case linkTypeID
            Case 4
                strSQL = " v.VoucherID as CouponID, v.VoucherTypeID as CouponTypeID, vd.VoucherHeader as CouponHeader "
            Case 5
                strSQL = " v.VoucherID as VoucherID, v.VoucherTypeID as VoucherTypeID, vd.VoucherHeader as VoucherHeader "
        End Select
        ' The join is only on VoucherTypeID, so each generated ID is repeated for every
        ' VoucherDetail row of that type. Used here is the 0/1 flag, not the summed count.
        strSQL = "Select " & strSQL & ", v.Used as Used, vd.* From VoucherDetail vd, VoucherUse" & posComID _
            & " v  Where  v.VoucherTypeID = vd.VoucherTypeID "
        Dim dtbVoucherDetail As DataTable = dbUtil.List(strSQL, objCnn)

        'Drop Voucher Use Table temp
        strSQL = "Drop Table If Exists VoucherUse" & posComID & ";"
        ' The result is already in memory, so the scratch table can be dropped before returning.
        dbUtil.sqlExecute(strSQL, objCnn)

        Return dtbVoucherDetail

    End Function 'GetCouponVoucherDetail

    ''' <summary>
    ''' Finds coupon types to add automatically for a shop on the sale date. It keeps one price
    ''' group per coupon type and drops any whose promotion matches nothing in the transaction.
    ''' </summary>
    Public Shared Function GetAutoAddPriceDiscountCouponDetail(
        ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal shopID As Integer _
        , ByVal saleDate As Date, ByVal transID As Integer, ByVal transComID As Integer) As DataTable

        Dim strDate As String = FormatDateForMySQL(saleDate)

        ' Filters to ReuseCoupon 3, TypeID 4, activated, not deleted, price group dated for the
        ' sale day and linked to the shop, and coupon not expired. A NULL end or expiry date
        ' counts as open. CouponID is the constant 1. PriceGroupID DESC places the highest group
        ' first within each type.
        Dim strSQL As String = "Select vd.*, vd.VoucherTypeID as CouponTypeID, vd.VoucherHeader as CouponHeader, " & _
            "1 as CouponID, ppg.* From VoucherDetail vd, PromotionPriceGroup ppg, PromotionLink pl, PromotionShopLink ps" & _
            " Where pl.LinkID = vd.VoucherTypeID AND vd.ReuseCoupon = " & 3 & _
            " AND  ppg.PriceGroupID = pl.PriceGroupID AND ppg.PriceFromDate <= " & strDate & _
            " AND  (ppg.PriceToDate >= " & strDate & " OR ppg.PriceToDate Is Null)" & _
            " AND ps.PriceGroupID = ppg.PriceGroupID AND  ps.ShopID = " & shopID & _
            " AND (vd.ExpireDate >= " & strDate & " OR vd.ExpireDate IS NULL)" & _
            " AND vd.Deleted = 0 AND  ppg.Deleted = 0 AND ppg.Activated = 1 AND ppg.TypeID = " & 4 & _
            " Order By vd.VoucherTypeID, ppg.PriceGroupID DESC "
        Dim dtbCoupon As DataTable = dbUtil.List(strSQL, objCnn)

        ' With no candidates, the empty table goes back unchanged.
        If dtbCoupon.Rows.Count = 0 Then Return dtbCoupon

        Dim drowOneCoupon() As DataRow
        Dim i, j As Integer

        For i = 0 To dtbCoupon.Rows.Count - 1
            ' The For limit was fixed at the start, but rows are deleted inside the loop, so i can
            ' run past the shrinking table.
            If i >= dtbCoupon.Rows.Count Then
                Exit For
            End If

            ' Deletes every row of this type except the first, which holds the highest
            ' PriceGroupID. AcceptChanges then removes the deleted rows from Rows, so later
            ' indexes shift down.
            drowOneCoupon = dtbCoupon.Select("VoucherTypeID = " & dtbCoupon.Rows(i)("VoucherTypeID"))
            If drowOneCoupon.Length > 1 Then
                For j = 1 To drowOneCoupon.Length - 1
                    drowOneCoupon(j).Delete()
                Next
                dtbCoupon.AcceptChanges()
            End If

            ' If no order line qualifies, the coupon row is removed and i steps back, so the row
            ' that moved into position i is still visited. Example: [A pg9, A pg7, B pg5] becomes
            ' [A pg9, B pg5] at i 0. If pg9 then fails, i returns to 0 and checks B.
            If Not TestPromotionHasOrderDiscount(dbUtil, objCnn, drowOneCoupon(0)("PriceGroupID") _
                    , transID, transComID, 4, "") Then
                drowOneCoupon(0).Delete()
                dtbCoupon.AcceptChanges()
                i = i - 1
            End If
        Next

        Return dtbCoupon

    End Function

    '================
    Public Shared Function TestPromotionHasOrderDiscount(
        ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection _
         , ByVal priceGroupID As Integer, ByVal transID As Integer, ByVal comID As Integer _
         , ByVal typeID As Integer, ByVal strOrderID As String) As Boolean

        ' Returns True when at least one order line in the transaction can take the promotion. A
        ' line qualifies when its allow flag for this typeID is 1 and its calculated price is
        ' above the minimum price. A non-empty strOrderID limits the check to those order IDs.
        Dim strFieldTemp As String
        Dim dtb As DataTable
        Dim i As Integer

        ' Selects which allow-flag column of OrderDetailPriceCalculateTemp is tested.
        ' GetOrderIDCanUseThisPromotion uses the same mapping, so the two must change together.
        Select Case typeID
            Case 4
                strFieldTemp = "DiscountAllowSameLVAtCoupon"
            Case 5
                strFieldTemp = "DiscountAllowSameLVAtVoucher"
            Case 1
                strFieldTemp = "DiscountAllowBeforeMember"
            Case 3
                strFieldTemp = "DiscountAllowBeforeStaff"
            Case 6
                strFieldTemp = "DiscountAllowBeforeOther"
            Case Else
                strFieldTemp = "DiscountAllow"
        End Select


        Dim strSQL As String = "Select FoodID as ProductID From OrderDetailPriceCalculateTemp Where " _
            & strFieldTemp & " = 1 AND TransactionID = " & transID _
            & " AND ComputerID = " & comID _
            & " AND  CalculatePrice > FoodMinimumPrice "

        ' Only digits, commas, whitespace and hyphens are accepted. Any other strOrderID gives
        ' False without running a query.
        If strOrderID <> "" Then
            If Not Regex.IsMatch(strOrderID, "^[0-9,\s-]*$") Then Return False
            strSQL = strSQL _
                & " AND OrderID IN (" & strOrderID & ") "
        End If

        dtb = dbUtil.List(strSQL, objCnn)
        If dtb.Rows.Count = 0 Then
            Return False
        End If

        ' Type 6 is decided on the allow flag and price alone, with no product matching against
        ' the price group.
        If typeID = 6 Then Return True

        Dim strProduct As String = ""
        Dim haveNull As Boolean = False
        ' Example: ProductIDs 12, 0 and 7 build "12, 0, 7, ". The trailing ", " is cut, giving
        ' "(12, 0, 7)", and the 0 sets haveNull.
        For i = 0 To dtb.Rows.Count - 1
            strProduct = strProduct & dtb.Rows(i)("ProductID") & ", "
            If dtb.Rows(i)("ProductID") = 0 Then
                haveNull = True
            End If
        Next
        strProduct = "(" & Mid(strProduct, 1, Len(strProduct) - 2) & ")"

        'Lay gia tri AmountType
        'If AmountType = 100 thi la KM san pham, thi neu trong bang PromotionProducts van tim khong duoc san pham tra ve
        'nghia la khong con co KM cho san pham do nua.
        'Neu AmountType <> 100 thi dieu nay khong uc xay ra

        strSQL = "Select AmountType From PromotionPriceGroup Where PriceGroupID = " & priceGroupID
        ' Rows(0) assumes the price group exists. Its AmountType picks which promotion table is
        ' matched below.
        dtb = dbUtil.List(strSQL, objCnn)
        If dtb.Rows(0)("AmountType") <> 100 Then
            ' When AmountType is not 100, a line with ProductID 0 qualifies the promotion without
            ' any product lookup. The AmountType 100 branch does not use haveNull.
            If haveNull Then Return True

            ' With POSDiscountHasSaleMode on, the product must also be on an OrderDetailFront line
            ' of this transaction. The promotion row must then have sale mode 0 or that line's
            ' sale mode.
            If Not clsUtilData.POSDiscountHasSaleMode Then
                strSQL = "Select PriceGroupID, ProductID From PromotionDiscount Where PriceGroupID = " _
                    & priceGroupID & " AND ProductID IN " & strProduct
            Else
                'Checked 2010.03.03
                'Them vao dieu kien sale mode khi su dung o mode POSDiscountHasSaleMode = True
                strSQL = "Select Distinct pd.PriceGroupID, pd.ProductID From PromotionDiscount pd, OrderDetailFront od" & _
                    " Where pd.PriceGroupID = " & priceGroupID _
                    & " AND pd.ProductID IN " & strProduct _
                    & " AND od.ProductID = pd.ProductID AND " _
                    & " od.TransactionID = " & transID & " AND od.ComputerID = " & comID _
                    & " AND  (pd.SaleMode = 0 OR pd.SaleMode = od.SaleMode) "
            End If

        Else
            ' For AmountType 100, only PromotionProducts rows with a non-zero amount or percent
            ' discount count as a match.
            If Not clsUtilData.POSDiscountHasSaleMode Then
                strSQL = "Select PriceGroupID, ProductID From PromotionProducts Where PriceGroupID = " _
                    & priceGroupID & " AND ProductID IN " & strProduct & " AND " _
                    & " ((DiscountAmount <> 0) Or (DiscountPercent <> 0)) "
            Else
                'Checked 2010.03.03
                'Them vao dieu kien sale mode khi su dung o mode POSDiscountHasSaleMode = True
                strSQL = "Select Distinct pd.PriceGroupID, pd.ProductID From PromotionProducts pd, OrderDetailFront od" & _
                    " Where pd.PriceGroupID = " & priceGroupID _
                    & " AND pd.ProductID IN " & strProduct _
                    & " AND  ((DiscountAmount <> 0) Or (DiscountPercent <> 0)) AND " _
                    & "od.ProductID = pd.ProductID AND " _
                    & " od.TransactionID = " & transID & " AND od.ComputerID = " & comID _
                    & " AND  (pd.SaleMode = 0 OR pd.SaleMode = od.SaleMode) "
            End If
        End If

        ' Any matching promotion row makes the result True.
        dtb = dbUtil.List(strSQL, objCnn)
        If dtb.Rows.Count = 0 Then
            Return False
        End If
        Return True

    End Function

    '================
    Public Shared Function GetOrderIDCanUseThisPromotion(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection _
        , ByVal priceGroupID As Integer, ByVal transID As Integer, ByVal transComID As Integer, ByVal typeID As Integer _
        , ByVal amountType As Integer) As String
        ' Returns the comma-separated OrderIDs of the transaction lines this price group can
        ' discount, or an empty string. Digits, commas and spaces pass
        ' TestPromotionHasOrderDiscount's strOrderID check, so the output can be used as that
        ' argument.
        Dim strSQL, strFieldTemp As String
        Dim dtb As DataTable
        Dim i As Integer

        Select Case typeID
            Case 4
                strFieldTemp = "DiscountAllowSameLVAtCoupon"
            Case 5
                strFieldTemp = "DiscountAllowSameLVAtVoucher"
            Case 1
                strFieldTemp = "DiscountAllowBeforeMember"
            Case 3
                strFieldTemp = "DiscountAllowBeforeStaff"
            Case 6
                strFieldTemp = "DiscountAllowBeforeOther"
            Case Else
                strFieldTemp = "DiscountAllow"
        End Select


        ' Type 6 takes every flagged line priced above its minimum price. The other branches skip
        ' the minimum-price test and match products instead.
        If typeID = 6 Then
            'Discount tu dong tinh cho phan con lai
            strSQL = "Select OrderID From OrderDetailPriceCalculateTemp Where " _
                & strFieldTemp & " = 1 AND TransactionID = " & transID _
                & " AND ComputerID = " & transComID _
                & " AND  CalculatePrice > FoodMinimumPrice "
        Else
            If amountType <> 100 Then
                'Khong phai Discount san pham
                If Not clsUtilData.POSDiscountHasSaleMode Then
                    ' The LEFT JOIN keeps every flagged line. The WHERE clause then keeps only
                    ' lines with FoodID 0 or with a PromotionDiscount row in this price group.
                    strSQL = "Select odp.OrderID From OrderDetailPriceCalculateTemp odp LEFT OUTER JOIN " _
                        & "PromotionDiscount pd ON " _
                        & " odp.FoodID = pd.ProductID AND pd.PriceGroupID = " & priceGroupID _
                        & " Where odp.TransactionID = " & transID _
                        & " AND odp.ComputerID = " & transComID _
                        & " AND  (odp.FoodID = 0 OR pd.ProductID IS NOT NULL) AND " _
                        & strFieldTemp & " = 1 "
                Else
                    'Checked 2010.03.03
                    'Them vao dieu kien sale mode khi su dung o mode POSDiscountHasSaleMode = True
                    strSQL = "Select odp.OrderID From OrderDetailFront od INNER JOIN OrderDetailPriceCalculateTemp odp" _
                        & " ON od.OrderDetailID = odp.OrderID AND " _
                        & " od.TransactionID = odp.TransactionID AND od.ComputerID = odp.ComputerID " _
                        & " LEFT OUTER JOIN PromotionDiscount pd ON " _
                        & " odp.FoodID = pd.ProductID AND pd.PriceGroupID = " & priceGroupID _
                        & " AND (pd.SaleMode = 0 OR pd.SaleMode = od.SaleMode)" _
                        & " Where odp.TransactionID = " & transID _
                        & " AND odp.ComputerID = " & transComID _
                        & " AND  (odp.FoodID = 0 OR pd.ProductID IS NOT NULL) AND " _
                        & "odp." & strFieldTemp & " = 1 "
                End If
            Else
                'Discount san pham
                If Not clsUtilData.POSDiscountHasSaleMode Then
                    ' Same shape as the branch above, but matched against PromotionProducts. The
                    ' non-zero discount test from TestPromotionHasOrderDiscount is not applied
                    ' here.
                    strSQL = "Select odp.OrderID From OrderDetailPriceCalculateTemp odp LEFT OUTER JOIN " _
                        & "PromotionProducts pd ON " _
                        & " odp.FoodID = pd.ProductID AND pd.PriceGroupID = " & priceGroupID _
                        & " Where odp.TransactionID = " & transID _
                        & " AND odp.ComputerID = " & transComID _
                        & " AND  (odp.FoodID = 0 OR pd.ProductID IS NOT NULL) AND " _
                        & strFieldTemp & " = 1 "
                Else
                    'Checked 2010.03.03
                    'Them vao dieu kien sale mode khi su dung o mode POSDiscountHasSaleMode = True
                    strSQL = "Select odp.OrderID From OrderDetailFront od INNER JOIN OrderDetailPriceCalculateTemp odp" _
                        & " ON od.OrderDetailID = odp.OrderID AND " _
                        & " od.TransactionID = odp.TransactionID AND od.ComputerID = odp.ComputerID " _
                        & " LEFT OUTER JOIN PromotionProducts pd ON " _
                        & " odp.FoodID = pd.ProductID AND pd.PriceGroupID = " & priceGroupID _
                        & " AND (pd.SaleMode = 0 OR pd.SaleMode = od.SaleMode)" _
                        & " Where odp.TransactionID = " & transID _
                        & " AND odp.ComputerID = " & transComID _
                        & " AND  (odp.FoodID = 0 OR pd.ProductID IS NOT NULL) AND " _
                        & "odp." & strFieldTemp & " = 1 "
                End If
            End If
        End If
        dtb = dbUtil.List(strSQL, objCnn)

        Dim strAll As String

        strAll = ""


        ' Example: OrderIDs 3 and 8 give "3, 8, ". The last ", " is trimmed to return "3, 8".
        For i = 0 To dtb.Rows.Count - 1
            strAll = strAll & dtb.Rows(i)("OrderID") & ", "
        Next

        If strAll <> "" Then
            strAll = Mid(strAll, 1, Len(strAll) - 2)
        End If

        Return strAll

    End Function


    'Coupon Voucher
    '========================
    Public Shared Function ListCouponVoucherDetail(ByVal dbUtil As CDBUtil _
        , ByVal objCnn As MySqlConnection, ByVal voucherTypeID As String) As DataTable

        ' voucherTypeID is a comma list placed inside IN (...). Any other character returns a new
        ' DataTable with no columns and skips the query.
        If voucherTypeID IsNot Nothing AndAlso Not Regex.IsMatch(voucherTypeID, "^[0-9,\s-]*$") Then
            Return New DataTable
        End If

        Dim strSQL As String = "Select * From VoucherDetail" _
            & " Where VoucherTypeID IN (" & voucherTypeID & ") "
        Return dbUtil.List(strSQL, objCnn)

    End Function

    '----------
    Public Shared Function InsertUpdateUseStatusVoucherCoupon(ByVal dbUtil As CDBUtil _
            , ByVal objCnn As MySqlConnection, ByVal voucherTypeID As String, ByVal voucherID As Integer _
            , ByVal comID As Integer _
            ) As Integer
        ' A rejected voucherTypeID returns 0 without touching Vouchers.
        If voucherTypeID IsNot Nothing AndAlso Not Regex.IsMatch(voucherTypeID, "^[0-9,\s-]*$") Then
            Return 0
        End If

        ' Use counts are kept per voucher, type and computer. GetCouponVoucherDetail later adds
        ' these rows together across computers.
        Dim strSQL As String = "Select * From Vouchers Where VoucherID = " & voucherID _
            & " AND VoucherTypeID = " & voucherTypeID _
            & " AND  ComputerID = " & comID
        Dim dtb As DataTable = dbUtil.List(strSQL, objCnn)
        ' The first use on a computer inserts Used 1, and each later use adds one. The return
        ' value is whatever sqlExecute reports.
        If dtb.Rows.Count = 0 Then
            strSQL = "Insert INTO Vouchers(VoucherID, VoucherTypeID, ComputerID, Used, UpdateDate) VALUES (" _
                & voucherID & ", " & voucherTypeID & ", " & comID & ", 1," _
                & FormatDateTimeForMySQL(Now) & " ) "
        Else
            strSQL = "Update Vouchers Set Used = Used + 1 , UpdateDate = " & FormatDateTimeForMySQL(Now) & " Where VoucherID = " & voucherID _
                & " AND VoucherTypeID = " & voucherTypeID _
                & " AND  ComputerID = " & comID
        End If
        Return dbUtil.sqlExecute(strSQL, objCnn)

    End Function

    '===========================

    Public Shared Function GetVoucherStaffPermission(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                     ByVal voucherTypeID As Integer) As DataTable
        Dim strSQL = "Select * From VoucherStaffPermission Where VoucherTypeID = " & voucherTypeID & " Order By StaffRoleID "
        ' Any exception while reading gives an empty DataTable, so callers cannot tell a failure
        ' from a voucher type with no permission rows.
        Try
            Dim dtb As DataTable = dbUtil.List(strSQL, objCnn)
            Return dtb
        Catch ex As Exception
            Return New DataTable
        End Try
    End Function

    '=================================================
    '=================================================
    '=================================================

    Public Shared Function DeleteBonusProductPricePromotion(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection _
        , ByVal transID As Integer, ByVal transComID As Integer) As Integer

        ' Collects the PromotionNPriceID of every line whose OrderStatusID is not 5.
        Dim strSQL As String = "Select PromotionNPriceID From OrderDetailFront Where TransactionID = " & transID _
            & " AND ComputerID = " & transComID & " AND OrderStatusID Not IN (5) "
        Dim dtb As DataTable = dbUtil.List(strSQL, objcnn)
        ' -1 means the transaction has no lines outside status 5, and nothing is deleted.
        If dtb.Rows.Count = 0 Then Return -1
        Dim str As String = ""
        Dim j As Integer
        'Delete Bonus Products
        For j = 0 To dtb.Rows.Count - 1
            str = str _
            & dtb.Rows(j)("PromotionNPriceID") & ", "
        Next
        str = "(" & Mid(str, 1, Len(str) - 2) & ")"
        ' Deletes only status 5 lines whose PromotionNPriceID appears among the lines collected
        ' above. Status 5 lines tied to other price groups are left in place.
        strSQL = "Delete From OrderDetailFront Where TransactionID = " & transID _
            & " AND ComputerID = " & transComID & " AND OrderStatusID IN (5) AND " _
            & " PromotionNPriceID IN " & str
        Return dbUtil.sqlExecute(strSQL, objcnn)
    End Function

    ''' <summary>
    ''' Lists the transaction's non-deleted lines with OrderStatusID 5, 7 or 8 that join a
    ''' PromotionPriceGroup through PromotionNPriceID, plus product and sale mode details.
    ''' dtOrderDetailField and dtProductField list the columns available in this schema.
    ''' </summary>
    Public Shared Function GetBonusProductInOrderDetail(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, ByVal transID As Integer,
                                                        ByVal comID As Integer, ByVal langIDForProductName As Integer,
                                                        ByVal langIDForProductScreenName As Integer,
                                                        ByVal dtOrderDetailField As DataTable, ByVal dtProductField As DataTable) As DataTable
        Dim strSQL, strFieldName, strField As String
        strField = ""

        ' A missing optional column is replaced by a constant or by the base ProductName. The
        ' result therefore always has the same column names.
        If HasFieldInDataTable(dtOrderDetailField, "OrderGroupID") Then
            strField &= ", od.OrderGroupID "
        Else
            strField &= ", 0 as OrderGroupID "
        End If

        ' Language 0 or 2 reads the base ProductName. Any other value n reads ProductNamen: 1
        ' gives "p.ProductName1 as ProductName".
        Select Case langIDForProductName
            Case 0, 2 : strFieldName = "p.ProductName"
            Case Else : strFieldName = "p.ProductName" & langIDForProductName & " as ProductName "
        End Select

        Select Case langIDForProductScreenName
            Case 0, 2 : strField &= ", p.ProductName as ProductScreenName "
            Case Else : strField &= ", p.ProductName" & langIDForProductScreenName & " as ProductScreenName "
        End Select

        If HasFieldInDataTable(dtProductField, "ProductName1") Then
            strField &= ", p.ProductName1 "
        Else
            strField &= ", p.ProductName as ProductName1 "
        End If

        If HasFieldInDataTable(dtProductField, "ProductName2") Then
            strField &= ", p.ProductName2 "
        Else
            strField &= ", p.ProductName as ProductName2 "
        End If

        If HasFieldInDataTable(dtProductField, "ProductName3") Then
            strField &= ", p.ProductName3 "
        Else
            strField &= ", p.ProductName as ProductName3 "
        End If

        ' StaffID is returned twice, once as SeatID. SplitNo -1 and AlreadyProcess 0 are fixed
        ' starting values for the caller. strField begins with a comma and ends with a space, so
        ' it fits between StaffID and From.
        strSQL = "Select od.OrderDetailID as OrderID, p.ProductID, p.ProductCode, " _
                 & strFieldName & ", " _
                 & " od.Amount as Amount, od.Price as Price, (od.Amount * od.Price) as TotalPrice, od.RetailPrice, " _
                 & " od.Comment as Comment, od.DiscountAllow as DiscountAllow, od.VATType, od.HasServiceCharge, " _
                 & " od.ProductSetType, ppg.PriceGroupID, ppg.AmountType, od.OrderStatusID, od.SaleMode, od.NoPrintBill, " _
                 & " od.PrintStatus, od.PromotionPriceID, od.PromotionNPriceID, -1 as SplitNo, od.ProductTotalPriceRoundingType, " _
                 & " od.SubmitOrderDateTime, od.StaffID as SeatID, s.PositionPrefix, s.PrefixText, 0 as AlreadyProcess, od.SubRoomID, od.StaffID " _
                 & strField _
                 & "From OrderDetailFront od, Products p, PromotionPriceGroup ppg, SaleMode s Where od.ProductID = p.ProductID " _
                 & " AND ppg.PriceGroupID = od.PromotionNPriceID AND " _
                 & " od.OrderStatusID IN (5,7,8) And od.Deleted = 0 AND od.SaleMode = s.SaleModeID AND " _
                 & " od.TransactionID = " & transID & " AND od.ComputerID = " & comID

        Dim dtb As DataTable = dbUtil.List(strSQL, objcnn)
        ' Each of the five name columns is passed to SetProductNameBySaleMode along with the sale
        ' mode's PrefixText column.
        SetProductNameBySaleMode(dtb, "ProductName", "PrefixText")
        SetProductNameBySaleMode(dtb, "ProductScreenName", "PrefixText")
        SetProductNameBySaleMode(dtb, "ProductName1", "PrefixText")
        SetProductNameBySaleMode(dtb, "ProductName2", "PrefixText")
        SetProductNameBySaleMode(dtb, "ProductName3", "PrefixText")
        Return dtb

    End Function

End Class
