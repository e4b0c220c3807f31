Imports POSTypeClass
Imports POSTypeClass.DiscountType
Imports POSTypeClass.VoucherProperty
Imports POSTypeClass.CouponVoucherStatus


Imports MySql.Data.MySqlClient

Imports POSMySQL.POSControl
Imports POSDBSQLFront

Partial Class POSDiscountMySQL


    ' Check promotion for normal transaction
    ''' <summary>
    ''' Lấy ra danh sách hàng Khuyến mãi có thể áp dụng vào 1 giao dịch 
    ''' </summary>
    ''' <param name="dbUtil"></param>
    ''' <param name="objcnn"></param>
    ''' <param name="priceGroupID">ID của hàng khuyến mãi</param>
    ''' <param name="transID">Transaction đang giao dịch</param>
    ''' <param name="comID">ID của máy bán hàng</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetNPromotionMemberOrCouponFromOrderDetailVersion6(ByVal dbUtil As CDBUtil, _
                   ByVal objcnn As MySqlConnection, ByVal priceGroupID As Integer, ByVal transID As Integer, _
                   ByVal comID As Integer, ByVal strOrderID As String, ByVal posComID As Integer, _
                   ByVal orderByMinPrice As Integer, ByVal isPromoLevel As Boolean) As DataTable

        ' Get all current status order detail
        Dim sOrderDetailStatus As String = CStr(CInt(POSOrderStatus.KitchenPopup)) & ", " & _
                                           CStr(CInt(POSOrderStatus.KitchenAcceptedPopup)) & ", " & _
                                           CStr(CInt(POSOrderStatus.KitchenPreparing))

        ' Get all submitted status order detail
        Dim sOrderDetailSubmitStatus As String = CStr(CInt(POSOrderStatus.Unsubmit)) & ", " & _
                                                CStr(CInt(POSOrderStatus.Changed)) & ", " & _
                                                CStr(CInt(POSOrderStatus.Deleted)) & ", " & _
                                                CStr(CInt(POSOrderStatus.Unsubmit))


        ' Starts as a single space so it can always be appended to both UNION branches; when
        ' strOrderID is empty neither branch is narrowed and every qualifying detail line of the
        ' transaction is considered.
        Dim sOrderDetailID As String = " "
        If strOrderID <> "" Then
            ' strOrderID is a comma-separated list of OrderDetailIDs placed as-is inside IN (...),
            ' for example "101, 102" gives " AND od.OrderDetailID IN (101, 102) ".
            sOrderDetailID = " AND od.OrderDetailID IN (" & strOrderID & ") "
        End If

        ' Holds the price group IDs that the second UNION branch accepts in od.PromotionNPriceID.
        ' Without isPromoLevel this is just priceGroupID. The first branch always uses
        ' priceGroupID alone.
        Dim sPriceGroupID As String = priceGroupID
        If isPromoLevel Then
            ' Each PromotionLevels row for this group contributes its SubPriceGroupID, so lines
            ' already tagged with a sub-level's group are returned together with the parent's.
            Dim getSQL As String = "Select * From PromotionLevels Where PriceGroupID = " & priceGroupID
            Dim dtPromotionLevels As DataTable = dbUtil.List(getSQL, objcnn)
            Dim j As Integer
            ' Adding the separator here means the loop and the trim below work the same whether or
            ' not any level rows exist.
            sPriceGroupID = sPriceGroupID & ", "

            ' Example: priceGroupID 7 with sub groups 8 and 9 builds "7, 8, 9, ". With no level
            ' rows it builds "7, ".
            For j = 0 To dtPromotionLevels.Rows.Count - 1
                sPriceGroupID = sPriceGroupID & dtPromotionLevels.Rows(j).Item("SubPriceGroupID") & ", "
            Next j
            ' Cuts the trailing ", " so the list is valid inside IN (...). "7, 8, 9, " becomes "7,
            ' 8, 9" and "7, " becomes "7".
            sPriceGroupID = Mid(sPriceGroupID, 1, Len(sPriceGroupID) - 2)
        End If

        'check có hiệu lực giới hạn 
        If Not FrontUtil.clsUtilData.POSDiscountHasSaleMode Then
            ' Without sale-mode support, the first branch is limited to products that are both
            ' listed in PromotionDiscount for this group and present on this transaction's order
            ' lines.
            Dim strGetProduct As String = "Select Distinct pd.ProductID From PromotionDiscount pd, OrderDetailFront od " & _
                "Where pd.PriceGroupID = " & priceGroupID & _
                " AND pd.ProductID = od.ProductID AND  " & _
               "od.TransactionID = " & transID & _
               " AND od.ComputerID = " & comID

            ' Applies the same OrderDetailID restriction as sOrderDetailID, so the product list
            ' comes only from the lines being evaluated.
            If strOrderID <> "" Then strGetProduct = strGetProduct & _
                " AND od.OrderDetailID IN (" & strOrderID & ") "

            Dim dtGetProduct As DataTable = dbUtil.List(strGetProduct, objcnn)
            Dim sProductWhereIN As String
            ' "(-1)" keeps the IN clause syntactically valid when no product qualifies. The first
            ' branch then matches only a product whose ID is -1.
            If (dtGetProduct.Rows.Count = 0) Then
                sProductWhereIN = "(-1)"
            Else
                sProductWhereIN = ""
                For i = 0 To dtGetProduct.Rows.Count - 1
                    sProductWhereIN = sProductWhereIN & dtGetProduct.Rows(i).Item("ProductID") & ", "
                Next i
                ' ProductIDs 12 and 15 give "12, 15, ", which is trimmed and wrapped to "(12,
                ' 15)".
                sProductWhereIN = "(" & Mid(sProductWhereIN, 1, Len(sProductWhereIN) - 2) & ")"
            End If

            ' First branch covers lines in the three kitchen statuses whose price-calculation row
            ' still has DiscountAllow = 1, skipping ProductSetType -1. Each line is joined to its
            ' OrderDetailPriceCalculateTemp row by OrderID, TransactionID and ComputerID. ppg is
            ' pinned to priceGroupID only, so the promotion's settings are copied onto every line.
            ' CalculatePricePerUnit is CalculatePrice divided by FoodAmount; for example, 90 over
            ' 3 gives 30.
            Dim strGet As String = "Select Distinct od.OrderDetailID, od.ProductID, od.OrderStatusID, " & _
            "odpt.CalculatePrice, od.Amount, ppg.PriceGroupID, " & _
            "  ppg.AmountType, ppg.NPromotionBaseOn, ppg.NPromotionAmountTypeProduct, ppg.NextReceiptCouponVoucherTypeID, " & _
            "  ppg.ProductAmount, ppg.PriceAmount, ppg.PercentDiscount, ppg.DiscountAmount, ppg.PriceType, " & _
            "  ppg.BonusProductAmount, odpt.FoodMinimumPrice, " & _
            "  ppg.AllowOtherPromo as PromoAllowDiscount, ppg.AllowOtherPromoSameLV as PromoAllowDiscountSameLV, " & _
            "  ppg.PromotionProperty, od.DiscountAllow as OrderAllowDiscount, " & _
            "  od.ProductSetType, (odpt.CalculatePrice/ odpt.FoodAmount) as CalculatePricePerUnit, od.SaleMode, od.SubmitOrderDateTime " & _
            "From OrderDetailFront od, PromotionPriceGroup ppg, OrderDetailPriceCalculateTemp odpt  " & _
            "Where od.TransactionID = " & transID & _
            " AND od.ComputerID = " & comID & _
            " AND   od.OrderStatusID IN (" & sOrderDetailStatus & ") AND odpt.DiscountAllow = 1 " & _
            "AND od.ProductSetType <> -1 AND   ppg.PriceGroupID = " & priceGroupID & " AND " & _
            "od.OrderDetailID = odpt.OrderID AND   od.TransactionID = odpt.TransactionID " & _
            "And od.ComputerID = odpt.ComputerID " & sOrderDetailID

            ' sProductWhereIN is always non-empty at this point (a list or "(-1)"), so the product
            ' filter is always added to the first branch.
            If sProductWhereIN <> "" Then _
                strGet = strGet & " AND od.ProductID IN " & sProductWhereIN

            ' Second branch covers lines in the submit-related statuses that are already tagged
            ' with one of the accepted price groups through PromotionNPriceID. It does not check
            ' DiscountAllow. UNION drops rows that both branches return.
            strGet = strGet & _
            " UNION " & _
            "Select od.OrderDetailID, od.ProductID, od.OrderStatusID, " & _
            "odpt.CalculatePrice, od.Amount, ppg.PriceGroupID, " & _
            "  ppg.AmountType, ppg.NPromotionBaseOn, ppg.NPromotionAmountTypeProduct, ppg.NextReceiptCouponVoucherTypeID, " & _
            "  ppg.ProductAmount, ppg.PriceAmount, ppg.PercentDiscount, ppg.DiscountAmount, ppg.PriceType, " & _
            "  ppg.BonusProductAmount, odpt.FoodMinimumPrice, " & _
            "  ppg.AllowOtherPromo as PromoAllowDiscount, ppg.AllowOtherPromoSameLV as PromoAllowDiscountSameLV, " & _
            "  ppg.PromotionProperty, od.DiscountAllow as OrderAllowDiscount, " & _
            "  od.ProductSetType, (odpt.CalculatePrice/ odpt.FoodAmount) as CalculatePricePerUnit, od.SaleMode, od.SubmitOrderDateTime " & _
            "From OrderDetailFront od, PromotionPriceGroup ppg, OrderDetailPriceCalculateTemp odpt  " & _
            "Where od.TransactionID = " & transID & _
            " AND od.ComputerID = " & comID & _
            " AND   od.OrderStatusID IN (" & sOrderDetailSubmitStatus & ") AND od.PromotionNPriceID = ppg.PriceGroupID AND  " & _
            " ppg.PriceGroupID IN (" & sPriceGroupID & ") AND od.OrderDetailID = odpt.OrderID AND od.ProductSetType <> -1 AND " & _
            "  od.TransactionID = odpt.TransactionID And od.ComputerID = odpt.ComputerID " & sOrderDetailID

            ' orderByMinPrice = 1 puts the highest unit price first; any other value puts the
            ' cheapest first. CalculatePrice and then OrderDetailID break ties, so equal-priced
            ' lines always come back in the same order. These names refer to the UNION's output
            ' columns.
            If orderByMinPrice = 1 Then
                strGet = strGet & " Order by CalculatePricePerUnit DESC, CalculatePrice, OrderDetailID "
            Else
                strGet = strGet & " Order by CalculatePricePerUnit, CalculatePrice, OrderDetailID "
            End If

            ' Returns one row per qualifying order line, with the promotion's settings attached
            ' for the caller to apply.
            Return dbUtil.List(strGet, objcnn)

        Else
            'added check SaleMode and SaleDay
            Dim strGet As String = "Select Distinct od.OrderDetailID, od.ProductID, od.OrderStatusID, " & _
              "odpt.CalculatePrice, od.Amount, ppg.PriceGroupID, " & _
              "  ppg.AmountType, ppg.NPromotionBaseOn, ppg.NPromotionAmountTypeProduct, ppg.NextReceiptCouponVoucherTypeID, " & _
              "  ppg.ProductAmount, ppg.PriceAmount, ppg.PercentDiscount, ppg.DiscountAmount, ppg.PriceType, " & _
              "  ppg.BonusProductAmount, odpt.FoodMinimumPrice, " & _
              "  ppg.AllowOtherPromo as PromoAllowDiscount, ppg.AllowOtherPromoSameLV as PromoAllowDiscountSameLV, " & _
              "  ppg.PromotionProperty, od.DiscountAllow as OrderAllowDiscount, " & _
              "  od.ProductSetType, (odpt.CalculatePrice/ odpt.FoodAmount) as CalculatePricePerUnit, od.SaleMode, od.SubmitOrderDateTime " & _
              "From OrderDetailFront od, PromotionPriceGroup ppg, OrderDetailPriceCalculateTemp odpt, PromotionDiscount pd  " & _
              "Where od.TransactionID = " & transID & _
              " AND od.ComputerID = " & comID & _
              " AND   od.OrderStatusID IN (" & sOrderDetailStatus & ") AND odpt.DiscountAllow = 1 AND od.ProductSetType <> -1 AND   " & _
              "od.ProductID = pd.ProductID AND pd.PriceGroupID = ppg.PriceGroupID AND (pd.SaleMode = od.SaleMode OR pd.SaleMode = 0) AND   " & _
                "ppg.PriceGroupID = " & priceGroupID & _
              " AND od.OrderDetailID = odpt.OrderID AND   od.TransactionID = odpt.TransactionID " & _
              "And od.ComputerID = odpt.ComputerID " & sOrderDetailID


            ' With sale-mode support, the branch built above instead joins PromotionDiscount
            ' directly, requiring a matching ProductID and a SaleMode equal to the line's or 0
            ' (any mode). The second branch appended here is the same as in the other path and
            ' ignores sale mode.
            strGet = strGet & _
            " UNION " & _
            "Select od.OrderDetailID, od.ProductID, od.OrderStatusID, " & _
            "odpt.CalculatePrice, od.Amount, ppg.PriceGroupID, " & _
            "  ppg.AmountType, ppg.NPromotionBaseOn, ppg.NPromotionAmountTypeProduct, ppg.NextReceiptCouponVoucherTypeID, " & _
            "  ppg.ProductAmount, ppg.PriceAmount, ppg.PercentDiscount, ppg.DiscountAmount, ppg.PriceType, " & _
            "  ppg.BonusProductAmount, odpt.FoodMinimumPrice, " & _
            "  ppg.AllowOtherPromo as PromoAllowDiscount, ppg.AllowOtherPromoSameLV as PromoAllowDiscountSameLV, " & _
            "  ppg.PromotionProperty, od.DiscountAllow as OrderAllowDiscount, " & _
            "  od.ProductSetType, (odpt.CalculatePrice/ odpt.FoodAmount) as CalculatePricePerUnit, od.SaleMode, od.SubmitOrderDateTime " & _
            "From OrderDetailFront od, PromotionPriceGroup ppg, OrderDetailPriceCalculateTemp odpt  " & _
            "Where od.TransactionID = " & transID & _
            " AND od.ComputerID = " & comID & _
            " AND   od.OrderStatusID IN (" & sOrderDetailSubmitStatus & ") AND od.PromotionNPriceID = ppg.PriceGroupID AND  " & _
            " ppg.PriceGroupID IN (" & sPriceGroupID & ") AND od.OrderDetailID = odpt.OrderID AND od.ProductSetType <> -1 AND " & _
            "  od.TransactionID = odpt.TransactionID And od.ComputerID = odpt.ComputerID " & sOrderDetailID

            ' Same ordering rule as the non-sale-mode path: 1 means the dearest unit price first,
            ' anything else means the cheapest first.
            If orderByMinPrice = 1 Then
                strGet = strGet & " Order by CalculatePricePerUnit DESC, CalculatePrice, OrderDetailID "
            Else
                strGet = strGet & " Order by CalculatePricePerUnit, CalculatePrice, OrderDetailID "
            End If

            ' Shape and columns match the other path, so callers can read the result without
            ' knowing which path ran.
            Return dbUtil.List(strGet, objcnn)

        End If
    End Function

    ''' <summary>
    ''' Cập nhật lại giá tính tiền
    ''' </summary>
    ''' <param name="dbUtil"></param>
    ''' <param name="objcnn"></param>
    ''' <param name="transID"></param>
    ''' <param name="transComID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function UpdateCalculatePrice(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, _
                                                ByVal transID As Integer, ByVal transComID As Integer) As Integer
        ' Subtracts each row's PricePromotionDiscount from CalculatePrice for the whole
        ' transaction on this computer. Each call subtracts again, so with CalculatePrice 100 and
        ' discount 20 one call gives 80 and a second call without a reset gives 60.
        Dim strUpdate As String = " Update OrderDetailPriceCalculateTemp  " & _
                                  "Set CalculatePrice =  CalculatePrice - PricePromotionDiscount " & _
                                  " Where TransactionID = " & transID & _
                                  " AND ComputerID = " & transComID

        ' Returns whatever dbUtil.sqlExecute reports for the statement.
        Return dbUtil.sqlExecute(strUpdate, objcnn)

    End Function

    ''' <summary>
    ''' Cập nhật trạng thái cho phép tính khuyến mãi trong bảng tính tiền
    ''' </summary>
    ''' <param name="dbUtil"></param>
    ''' <param name="objcnn"></param>
    ''' <param name="transID">Transaction đang bán</param>
    ''' <param name="transComID">ID của máy bán hàng</param>
    ''' <param name="orderID">ID của món hàng</param>
    ''' <param name="discountAllow">Có cho phép khuyến mãi tiếp theo (Theo nhóm giá)</param>
    ''' <returns>Số dòng được cập nhật</returns>
    ''' <remarks></remarks>
    Public Shared Function UpdateDiscountAllowForNPromotion(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, _
                                                ByVal transID As Integer, ByVal transComID As Integer, _
                                                ByVal orderID As Integer, ByVal discountAllow As Integer) As Integer
        ' Targets one line's price-calculation row. Setting 0 removes the line from the
        ' kitchen-status branch of GetNPromotionMemberOrCouponFromOrderDetailVersion6, which
        ' requires odpt.DiscountAllow = 1.
        Dim strUpdate As String = " Update OrderDetailPriceCalculateTemp  Set DiscountAllow = " & discountAllow & _
                                  " Where TransactionID = " & transID & _
                                  " AND ComputerID = " & transComID & _
                                  " AND    OrderID = " & orderID

        Return dbUtil.sqlExecute(strUpdate, objcnn)
    End Function

    ''' <summary>
    ''' Hàm reset giá khuyến mãi đang tính toán lại
    ''' </summary>
    ''' <param name="dbUtil"></param>
    ''' <param name="objcnn"></param>
    ''' <param name="transID"></param>
    ''' <param name="transComID"></param>
    ''' <param name="orderID"></param>
    ''' <param name="dType"></param>
    ''' <param name="allowOtherDiscount"></param>
    ''' <param name="priceIncludePricePromotion"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function ResetPromotionDiscount(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, _
                                                ByVal transID As Integer, ByVal transComID As Integer, _
                                                ByVal orderID As Integer, ByVal dType As DiscountType, _
                                                ByVal allowOtherDiscount As Integer, _
                                                ByVal priceIncludePricePromotion As Boolean) As Integer
        ' Holds the expression that CalculatePrice is reset to for the member, staff and coupon
        ' cases.
        Dim strColumn As String
        Dim strUpdate As String = " Update OrderDetailPriceCalculateTemp "
        ' Level-2 promotion reset: clears the promotion discount, restores CalculatePrice to
        ' FoodTotalPrice and sets DiscountAllow from allowOtherDiscount. allowOtherDiscount is
        ' used only in this case.
        If dType = DiscountType.PromotionLv2 Then
            strUpdate = strUpdate & _
                        " Set PricePromotionDiscount = 0," & _
                        " CalculatePrice = FoodTotalPrice, DiscountAllow = " & allowOtherDiscount
        Else
            ' When priceIncludePricePromotion is True, the reset keeps any promotion discount
            ' already taken. For example, FoodTotalPrice 100 with PricePromotionDiscount 20 resets
            ' CalculatePrice to 80; otherwise it returns to FoodRetailPrice.
            If Not priceIncludePricePromotion Then
                strColumn = "FoodRetailPrice"
            Else
                strColumn = "FoodTotalPrice - PricePromotionDiscount"
            End If
            ' Only Member, Staff and Coupon have a reset here; each clears its own discount column
            ' and recalculates the price from strColumn.
            Select Case dType
                Case DiscountType.Member
                    strUpdate = strUpdate & _
                                " Set MemberDiscount = 0, CalculatePrice = " & strColumn
                Case DiscountType.Staff
                    strUpdate = strUpdate & _
                            " Set StaffDiscount = 0, CalculatePrice = " & strColumn
                Case DiscountType.Coupon
                    strUpdate = strUpdate & _
                                " Set CouponDiscount = 0, CalculatePrice = " & strColumn
            End Select
        End If

        ' Limits the reset to one order line of one transaction on one computer.
        strUpdate = strUpdate & _
                    " Where TransactionID = " & transID & _
                    " AND ComputerID = " & transComID & _
                    " AND OrderID = " & orderID

        ' Returns the result of dbUtil.sqlExecute for the update.
        Return dbUtil.sqlExecute(strUpdate, objcnn)
    End Function

    ''' <summary>
    ''' Lấy ra danh sách các khuyến mãi (Hiển thị trong bán hàng)
    ''' </summary>
    ''' <param name="dbUtil"></param>
    ''' <param name="objcnn"></param>
    ''' <param name="shopID">Chi nhánh đang bán</param>
    ''' <param name="comID">Máy đang bán hàng</param>
    ''' <param name="currentDate">Ngày GD</param>
    ''' <param name="lisPromotionDetail">Lấy chi tiết toàn bộ thẻ có sẵn trên Table PromotionPriceGroup</param>
    ''' <param name="isForWebService">Nếu bằng <b>False</b>: Lấy thêm thông tin cho Button.<br/>Ngược lại: Thêm thông tin của Nhóm giá vào. Vì nút khuyến mãi bán hàng nhân viên lúc đầu là tạo ra nút giảm giá. Nhưng có thêm tích năng 1 nút sẽ chứa nhiều khuyến mãi khác nhau. Dựa vào số lần bấm <b>Promo</b> để chọn khuyến mãi thích hợp <br/>Web Service chỉ cần lấy ra Nhóm giá luôn</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetFastDiscountButtonOrListPromotion(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, _
                                                                ByVal shopID As Integer, _
                                                                ByVal comID As Integer, ByVal currentDate As Date, _
                                                                ByVal lisPromotionDetail As Boolean, _
                                                                ByVal isForWebService As Boolean) As DataTable
        Dim i As Integer
        ' Gets the shop's product groups through the product-level link. When none are linked, the
        ' filter falls back to groups whose ProductLevelID equals shopID.
        Dim strGetListProducts As String = POSProductSQL.GetProductGroupFromProductLevelLinkGroup _
        (dbUtil, objcnn, shopID)
        If strGetListProducts = "" Then
            strGetListProducts = " AND pg.ProductLevelID = " & shopID & " "
        Else
            strGetListProducts = " AND pg.ProductGroupID IN (" & strGetListProducts & ") "
        End If

        Dim dtProductList As DataTable
        Dim getListProductStr As String
        Dim strGetListProductID As String 'Product List Of Shop

        ' Inserted as-is, without added quotes, into every date comparison below.
        Dim dateStr As String = pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(currentDate)
        ' Collects the shop's products whose product, department and group rows are all not
        ' deleted.
        getListProductStr = "Select p.ProductID From Products p, ProductDept pd, ProductGroup pg " & _
            "Where p.ProductDeptID = pd.ProductDeptID AND pd.ProductGroupID = pg.ProductGroupID AND  p.Deleted = 0 AND pd.Deleted = 0 AND pg.Deleted = 0 " & _
            strGetListProducts
        dtProductList = dbUtil.List(getListProductStr, objcnn)
        strGetListProductID = ""
        ' Builds a comma-separated ProductID list, for example "(3, 8, 21)". "(-1)" stands in when
        ' the shop has no products, so the IN clauses below stay valid.
        For i = 0 To dtProductList.Rows.Count - 1
            strGetListProductID = strGetListProductID & _
            dtProductList.Rows(i).Item("ProductID") & ", "
        Next i
        If strGetListProductID <> "" Then
            strGetListProductID = "(" & Mid(strGetListProductID, 1, _
            Len(strGetListProductID) - 2) & ")"
        Else
            strGetListProductID = "(-1)"
        End If

        ' Add Product and Promotion to temp table
        Dim strGet As String = "Drop Table If Exists PromotionInShop" & comID & "; "
        ' The scratch table name carries comID so terminals sharing one database each use their
        ' own table. Dropping it first clears rows left by an earlier call that did not reach the
        ' final drop.
        dbUtil.sqlExecute(strGet, objcnn)

        strGet = "Create Table If Not Exists PromotionInShop" & comID & " " & _
        "(PriceGroupID int NOT NULL); "
        ' A single-column holder for the candidate price group IDs.
        dbUtil.sqlExecute(strGet, objcnn)

        ' Adds groups that discount any of the shop's products.
        strGet = "Insert INTO PromotionInShop" & comID & " Select Distinct PriceGroupID From PromotionDiscount " & _
        "Where ProductID IN " & strGetListProductID
        dbUtil.sqlExecute(strGet, objcnn)

        ' Adds groups from PromotionProducts for the same products. A group found by both inserts
        ' appears twice, which the DISTINCT below collapses.
        strGet = "Insert INTO PromotionInShop" & comID & " " & _
                "Select Distinct PriceGroupID From PromotionProducts " & _
                "Where ProductID IN " & strGetListProductID
        dbUtil.sqlExecute(strGet, objcnn)

        ' Keeps only candidate groups that are also linked to this shop through PromotionShopLink.
        strGet = "Select Distinct ps.PriceGroupID From PromotionInShop" & comID & " p, PromotionShopLink ps " & _
            "Where p.PriceGroupID = ps.PriceGroupID AND " & _
            "ps.ShopID = " & shopID
        ' Get List Of Valid PromotionPriceGroup
        Dim dtListOfValidPromotion As DataTable = dbUtil.List(strGet, objcnn)
        ' Builds " (4, 9) " style text for the IN filters below, or " (-1) " when no promotion is
        ' valid for the shop.
        Dim strPriceGroupID As String = ""
        For i = 0 To dtListOfValidPromotion.Rows.Count - 1
            strPriceGroupID = strPriceGroupID & dtListOfValidPromotion.Rows(i).Item("PriceGroupID") & _
            ", "
        Next i
        If strPriceGroupID <> "" Then
            strPriceGroupID = " (" & Mid(strPriceGroupID, 1, Len(strPriceGroupID) - 2) & ") "
        Else
            strPriceGroupID = " (-1) "
        End If


        Dim dt As DataTable
        ' Lấy chi tiết thẻ khuyến mãi - Được dùng ở màn hình hiển thị khuyến mãi.
        If lisPromotionDetail Then
            ' Promotion-screen path: lists active, undeleted promotions in the shop list whose
            ' date range covers the given date, where a null PriceToDate means no end date. The
            ' LEFT JOIN keeps promotions with no link row (LinkID is null) and returns one row per
            ' link when several exist.
            strGet = "SELECT ppg.*, pl.LinkID FROM PromotionPriceGroup ppg " & _
                    "LEFT OUTER JOIN PromotionLink pl ON pl.PriceGroupID = ppg.PriceGroupID " & _
                    "Where ppg.PriceFromDate <= " & dateStr & _
                    " AND (ppg.PriceToDate >= " & dateStr & _
                    " OR ppg.PriceToDate Is Null ) AND  " & _
                    "ppg.Activated = 1 AND ppg.Deleted = 0 " & _
                    "AND ppg.PriceGroupID IN " & strPriceGroupID & _
                    " Order by ppg.TypeID, ppg.PriceGroupID "

            ' This table is returned after the scratch table is dropped.
            dt = dbUtil.List(strGet, objcnn)
        Else

            ' Checks whether DiscountButton has a SaleModeAvailable column. If not, an
            ' empty-string column with that name is supplied, so every UNION branch still has the
            ' same columns.
            strGet = "Show Fields From DiscountButton Where Field = 'SaleModeAvailable'"
            Dim dtShow As DataTable = dbUtil.List(strGet, objcnn)
            Dim strAddField As String
            If dtShow.Rows.Count = 0 Then
                strAddField = ", '' as SaleModeAvailable "
            Else
                strAddField = ", SaleModeAvailable "
            End If

            Dim strAddFieldForWebService As String
            Dim strAddSaleModeForWebService As String
            ' For the web service, every promotion-backed branch also returns the promotion's
            ' PriceGroupID and PromotionPriceName. The first branch supplies constant 0s under
            ' those names, so column counts match across the UNION.
            If isForWebService = False Then
                strAddFieldForWebService = " "
                strAddSaleModeForWebService = " "
            Else
                strAddFieldForWebService = ", pp.PriceGroupID, pp.PromotionPriceName "
                strAddSaleModeForWebService = ", 0 as PriceGroupID, 0 as PromotionPriceName "
            End If
            ' Button types 1 and 2 are listed whenever they are not deleted, with no promotion,
            ' date or shop check and with zero member, staff and coupon IDs.
            strGet = "Select ID as ButtonID, Type, Discount, MemberStaffCode, CouponHeader, CouponTypeName, " & _
            "ButtonOrder, ButtonName,  0 as MemberID, 0 as StaffID, 0 as CouponTypeID, 0 as RequireReferenceNo " & _
                     strAddSaleModeForWebService & strAddField & _
            "From DiscountButton Where Deleted = 0 AND Type IN (1,2) "
            ' Type 3 (member) buttons appear only if the button's MemberStaffCode matches a member
            ' whose member group is linked to a currently valid, shop-enabled promotion of TypeID
            ' 1. The member's ID is returned.
            strGet = strGet & _
            " UNION " & _
            "Select Distinct db.ID as ButtonID, db.Type, db.Discount, db.MemberStaffCode, db.CouponHeader, db.CouponTypeName, " & _
            " db.ButtonOrder, db.ButtonName, m.MemberID, 0 as StaffID, 0 as CouponTypeID, 0 as RequireReferenceNo " & _
            strAddFieldForWebService & _
            strAddField & _
            "From DiscountButton db, PromotionPriceGroup pp, PromotionLink pl, Members m " & _
            "Where db.Deleted = 0 AND db.Type IN (3) AND db.MemberStaffCode = m.MemberCode AND " & _
            " m.MemberGroupID = pl.LinkID AND pl.PriceGroupID = pp.PriceGroupID AND " & _
            " pp.TypeID = 1 AND pp.Activated = 1 AND pp.Deleted = 0 AND pp.PriceFromDate <= " & dateStr & _
            " AND  ((pp.PriceToDate >= " & dateStr & ") OR (pp.PriceToDate IS NULL)) AND pp.PriceGroupID IN " & strPriceGroupID
            ' Type 4 (staff) buttons follow the same pattern through the staff's StaffRoleID and
            ' promotions of TypeID 3, returning StaffID.
            strGet = strGet & _
            " UNION " & _
            "Select Distinct db.ID as ButtonID, db.Type, db.Discount, db.MemberStaffCode, db.CouponHeader, db.CouponTypeName, " & _
            " db.ButtonOrder, db.ButtonName, 0 as MemberID, s.StaffID, 0 as CouponTypeID, 0 as RequireReferenceNo " & _
            strAddFieldForWebService & _
            strAddField & _
            "From DiscountButton db, PromotionPriceGroup pp, PromotionLink pl, Staffs s " & _
            "Where db.Deleted = 0 AND db.Type IN (4) AND db.MemberStaffCode = s.StaffCode AND " & _
            " s.StaffRoleID = pl.LinkID AND pl.PriceGroupID = pp.PriceGroupID AND " & _
            " pp.TypeID = 3 AND pp.Activated = 1 AND pp.Deleted = 0 AND pp.PriceFromDate <= " & dateStr & _
            " AND  ((pp.PriceToDate >= " & dateStr & ") OR (pp.PriceToDate IS NULL)) AND " & _
            " pp.PriceGroupID IN " & strPriceGroupID
            ' Types 5 and 6 match the button's CouponHeader to a VoucherDetail header whose
            ' voucher type is linked to a promotion of TypeID 4 or 5. They return the voucher type
            ' as CouponTypeID, together with its RequireReferenceNo flag.
            strGet = strGet & _
            " UNION " & _
            "Select Distinct db.ID as ButtonID, db.Type, db.Discount, db.MemberStaffCode, db.CouponHeader, db.CouponTypeName, " & _
            " db.ButtonOrder, db.ButtonName, 0 as MemberID, 0 as StaffID, vd.VoucherTypeID as CouponTypeID, " & _
            " vd.RequireReferenceNo " & _
            strAddFieldForWebService & _
            strAddField & _
            "From DiscountButton db, PromotionPriceGroup pp, PromotionLink pl, VoucherDetail vd " & _
            "Where db.Deleted = 0 AND db.Type IN (5,6) AND db.CouponHeader = vd.VoucherHeader AND " & _
            " vd.VoucherTypeID = pl.LinkID AND pl.PriceGroupID = pp.PriceGroupID AND " & _
            " pp.TypeID In (4,5) AND pp.Activated = 1 AND pp.Deleted = 0 AND pp.PriceFromDate <= " & dateStr & _
            " AND  ((pp.PriceToDate >= " & dateStr & ") OR (pp.PriceToDate IS NULL)) AND " & _
            " pp.PriceGroupID IN " & strPriceGroupID
            ' The ordering applies to the whole UNION. Without the web-service columns, duplicate
            ' button rows from several matching promotions collapse into one; with them, a button
            ' yields one row per promotion.
            strGet = strGet & " Order by ButtonOrder "


            dt = dbUtil.List(strGet, objcnn)
        End If
        ' Removes the per-computer scratch table before returning, on both paths.
        strGet = "Drop Table If Exists PromotionInShop" & comID & "; "
        dbUtil.sqlExecute(strGet, objcnn)
        Return dt
    End Function

    ''' <summary>
    ''' Lấy ra tất tốt cả các đoạn số của (Như 1 - 40)
    ''' </summary>
    ''' <param name="dbUtil"></param>
    ''' <param name="objCnn"></param>
    ''' <param name="voucherTypeID"></param>
    ''' <returns>DataTable ("VoucherTypeID", "StartNo", "EndNo")</returns>
    ''' <remarks></remarks>
    Public Shared Function GetCouponVoucherAllRange(ByVal dbUtil As CDBUtil, _
                                                            ByVal objCnn As MySqlConnection, _
                                                            ByVal voucherTypeID As String) As DataTable

        ' voucherTypeID is a comma-separated ID list placed inside IN (...). A type with several
        ' number ranges returns one row per range.
        Dim strGet As String = "Select VoucherTypeID, StartNo, EndNo From VoucherRange " & _
                                    "Where VoucherTypeID IN (" & voucherTypeID & ") "
        Return dbUtil.List(strGet, objCnn)

    End Function


    'Không có kiểm tra ngày

    ''' <summary>
    ''' Lấy chi tiết các thẻ khuyến mãi được link trong 1 nhóm (Coupon)
    ''' </summary>
    ''' <param name="dbUtil"></param>
    ''' <param name="objCnn"></param>
    ''' <param name="groupOfPromoID">Danh sách các ID của Nhóm giá</param>
    ''' <returns> "PriceGroupID, VoucherTypeID, TypeID, VoucherTypeName, VoucherHeader, FromNo, ToNo, ExpireDate, ExpirePromotion, VoucherValue, Activated, Deleted, ReuseCoupon, RequireReferenceNo" </returns>
    ''' <remarks></remarks>
    Public Shared Function GetPromotionAndVoucherDetailFromPromotionLink(ByVal dbUtil As CDBUtil, _
                                       ByVal objCnn As MySqlConnection, ByVal groupOfPromoID As String) As DataTable


        ' Matches each voucher type to the price groups in groupOfPromoID through
        ' PromotionLink.LinkID, returning one row per voucher-and-link pair with the promotion
        ' columns followed by the voucher columns. Activated and Deleted are not filtered.
        Dim strGet As String = "Select pg.*, v.* From VoucherDetail v, PromotionLink pl, PromotionPriceGroup pg " & _
            "Where v.VoucherTypeID = pl.LinkID AND pl.PriceGroupID IN (" & groupOfPromoID & ") AND " & _
            "pl.PriceGroupID = pg.PriceGroupID "


        Return dbUtil.List(strGet, objCnn)
    End Function


    ''' <summary>
    ''' Lấy ra chi tiết của Voucher
    ''' </summary>
    ''' <param name="dbUtil"></param>
    ''' <param name="objCnn"></param>
    ''' <param name="voucherTypeID">Voucher đang lấy</param>
    ''' <param name="saleDate">Ngày giao dịch</param>
    ''' <returns> "VoucherTypeID, TypeID, VoucherTypeName, VoucherHeader, FromNo, ToNo, ExpireDate, ExpirePromotion, VoucherValue, Activated, Deleted, ReuseCoupon, RequireReferenceNo" </returns>
    ''' <remarks></remarks>
    Public Shared Function GetVoucherDetail(ByVal dbUtil As CDBUtil, _
                              ByVal objCnn As MySqlConnection, _
                                ByVal voucherTypeID As Integer, ByVal saleDate As String) As DataTable

        ' saleDate is concatenated without quotes, so it must already be a SQL date literal. A
        ' null ExpireDate means the voucher never expires. Activated and Deleted are not checked
        ' here.
        Dim strGet As String = "Select * From VoucherDetail " & _
                     "Where VoucherTypeID = " & voucherTypeID & _
                            " AND ((ExpireDate Is NULL) OR " & _
                    " (ExpireDate >= " & saleDate & ")) "


        Return dbUtil.List(strGet, objCnn)
    End Function

    ''' <summary>
    ''' Lấy ID của Coupon dựa  trên Header nhập vào 
    ''' </summary>
    ''' <param name="dbUtil"></param>
    ''' <param name="objCnn"></param>
    ''' <param name="couponVoucherHeader">Chuỗi của CouponVoucherHeader</param>
    ''' <returns>ID của Coupon/Voucher tương ứng</returns>
    ''' <remarks></remarks>
    Public Shared Function GetCouponVoucherTypeFromHeader(ByVal dbUtil As CDBUtil, _
                                       ByVal objCnn As MySqlConnection, ByVal couponVoucherHeader As String) As Integer

        ' The header is passed through ReplaceSuitableStringForSQL before being quoted, and only
        ' active, undeleted vouchers match. Sorting by VoucherTypeID makes the lowest type ID win
        ' when several vouchers share a header.
        Dim strGetPTT As String = "Select vd.* " & _
                "From VoucherDetail vd " & _
                "Where vd.VoucherHeader = '" & pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(couponVoucherHeader) & "' " & _
                "AND vd.Activated = 1 AND vd.Deleted = 0 " & _
                "Order By vd.VoucherTypeID "
        Dim dtPTT As DataTable = dbUtil.List(strGetPTT, objCnn)
        ' Returns 0 when no voucher matches. Otherwise it returns the TypeID column of the first
        ' row, not its VoucherTypeID.
        If dtPTT.Rows.Count = 0 Then
            Return 0
        Else
            Return dtPTT.Rows(0).Item("TypeID")
        End If

    End Function

    ''' <summary>
    ''' Lấy ra thông tin của Coupon/Voucher. Kiểm tra điều kiện sử dụng của Coupon/Voucher có đúng với yêu cầu không (Như chỉ được sử dụng mỗi ngày 1 lần)
    ''' </summary>
    ''' <param name="dbUtil"></param>
    ''' <param name="objCnn"></param>
    ''' <param name="voucherHeader">Header của Coupon/Voucher</param>
    ''' <param name="fromID">ID bắt đầu</param>
    ''' <param name="toID">ID kết thúc. Nếu có đơn lẻ thì giống Đầu</param>
    ''' <param name="posComID">ID của máy bán hàng</param>
    ''' <param name="linkTypeID">ID của Nhóm giá đang xài</param>
    ''' <param name="saleDate">Ngày sử dụng đoạn Coupon này</param>
    ''' <param name="forReuseType"></param>
    ''' <returns>Duy nhất một dòng chứa thông tin của Coupon/Voucher đó, nếu như chưa được sử dụng. Nếu không trả về DataTable trống</returns>
    ''' <remarks></remarks>
    Public Shared Function GetCouponVoucher(ByVal dbUtil As CDBUtil, _
                                                            ByVal objCnn As MySqlConnection, _
                                                            ByVal voucherHeader As String, _
                                                            ByVal fromID As Integer, ByVal toID As Integer, _
                                                            ByVal posComID As Integer, _
                                                            ByVal linkTypeID As Integer, _
                                                            ByVal saleDate As Date, _
                                                            ByVal forReuseType As Integer) As DataTable

        ' Built according to the reuse rule, then used only to find a VoucherTypeID for the
        ' detailed check.
        Dim strGet As String

        'Neu hang duoc tai su dung
        Select Case forReuseType
            ' Một giao dịch xài được nhiều lần
            Case CInt(CouponVoucherStatus.ReUsePerDay)
                ' Per-day reusable: matches by header plus ReuseCoupon equal to ReUsePerDay,
                ' ignoring number ranges and fromID and toID.
                strGet = "Select vd.* From VoucherDetail vd Where vd.VoucherHeader = '" & _
                                pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(voucherHeader) & "' " & _
                               "AND  vd.ReuseCoupon = " & CInt(CouponVoucherStatus.ReUsePerDay) & " " & _
                                "AND vd.Activated = 1 AND vd.Deleted = 0 "
            Case CInt(CouponVoucherStatus.ReuseAllTime)
                ' Reusable at any time: matches by header only, with no ReuseCoupon or range
                ' check.
                strGet = "Select vd.* From VoucherDetail vd Where vd.VoucherHeader = '" & _
                            pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(voucherHeader) & "' " & _
                            "AND  vd.Activated = 1 AND vd.Deleted = 0 "
            Case Else
                ' Normal coupons need one VoucherRange row that covers the whole fromID to toID
                ' span. With StartNo 1 and EndNo 40, the span 5 to 10 matches, but 35 to 45 does
                ' not. A single coupon passes the same number as both fromID and toID.
                strGet = "Select vd.* " & _
                    "From VoucherRange vr, VoucherDetail vd " & _
                    "Where vd.VoucherTypeID = vr.VoucherTypeID AND  " & _
                            "vd.VoucherHeader = '" & pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(voucherHeader) & "' " & _
                            "AND  vr.StartNo <= " & fromID & " AND vr.EndNo >= " & toID & _
                            " AND vd.Activated = 1 AND vd.Deleted = 0 "
        End Select

        ' An empty result returns the empty table directly, without calling the detailed lookup.
        Dim dt As DataTable = dbUtil.List(strGet, objCnn)
        If dt.Rows.Count = 0 Then Return dt

        ' Only the first row's VoucherTypeID is used, and the query has no ORDER BY. forReuseType
        ' is not passed on. All other inputs go unchanged to GetCouponVoucherDetail, whose table
        ' becomes the result.
        Return GetCouponVoucherDetail(dbUtil, objCnn, CInt(dt.Rows(0).Item("VoucherTypeID")), _
                                                   fromID, toID, posComID, _
                                                   linkTypeID, saleDate)

    End Function

End Class
