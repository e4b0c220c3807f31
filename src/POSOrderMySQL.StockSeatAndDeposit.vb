' Works out material stock for products being ordered, and updates front order lines for seats,
' groups, deposits and N-price promotions. The stock method works entirely in MySQL tables whose
' names end with the terminal's computer ID. It settles each product's sale mode, expands recipes
' into materials, and sums month-to-date stock documents, reserves and today's orders. It then
' returns one row per product and material pair and drops the tables. The order-line methods each
' run one or a few UPDATE or DELETE statements keyed by transaction ID plus computer ID, and the
' price-calculation table they touch is the one the VAT sum reads.
Imports POSMySQL.POSControl
Imports MySql.Data.MySqlClient
Imports pRoMiSeUtil.pRoMiSeUtil

Partial Friend Class POSOrderMySQL

#Region "Query Material function"

    ''' <summary>
    ''' Returns, for each requested product, every material in its recipe together with summed
    ''' CurrentAmount and ReserveAmount for the inventory invID. The caller compares these against
    ''' UseAmount and MinimumStock. AlreadyProcess is always 0 here and is left for the caller to
    ''' use.
    ''' </summary>
    Public Shared Function GetProductCurrentStockAmount(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal saleDate As Date, ByVal addProductID() As Integer, ByVal saleMode As Integer, ByVal defaultSaleModeForComponent As Integer, ByVal invID As Integer, ByVal posComID As Integer) As DataTable
        Dim reCheckDT As DataTable
        Dim sqlCom As String
        Dim i As Integer
        Dim strPID As String
        Dim dateStr As String = FormatDateForMySQL(saleDate)
        Dim saleMonthStr As String

        ' Each scratch table is dropped before it is created, so rows left by an earlier call on
        ' the same terminal that stopped part way are cleared. The posComID suffix keeps terminals
        ' from sharing tables.
        sqlCom = "Drop Table If Exists RealTimeProductForValidSaleMode" & posComID & ";"
        dbUtil.sqlExecute(sqlCom, objCnn)
        sqlCom = "Create Table If Not Exists RealTimeProductForValidSaleMode" & posComID & " (ProductID int NOT NULL, SaleMode tinyint NOT NULL); "
        dbUtil.sqlExecute(sqlCom, objCnn)
        ' strPID becomes the comma list of requested IDs, e.g. {12, 40} gives "12, 40". An empty
        ' array gives "-1", so the later NOT IN and IN clauses stay valid SQL and match no
        ' product.
        strPID = ""
        For i = 0 To addProductID.Length - 1
            sqlCom = "Insert INTO RealTimeProductForValidSaleMode" & posComID & "(ProductID, SaleMode) VALUES(" & addProductID(i) & ", " & saleMode & ") "
            dbUtil.sqlExecute(sqlCom, objCnn)
            strPID &= CStr(addProductID(i)) & ", "
        Next
        If strPID <> "" Then
            strPID = Mid(strPID, 1, Len(strPID) - 2)
        Else
            strPID = "-1"
        End If
        ' Products whose sale mode is not the default are checked for a recipe that is active on
        ' the sale date in that mode.
        sqlCom = "Select * From RealTimeProductForValidSaleMode" & posComID & " Where SaleMode <> " & defaultSaleModeForComponent
        reCheckDT = dbUtil.List(sqlCom, objCnn)
        If reCheckDT.Rows.Count > 0 Then
            ' The LEFT JOIN with pc.PGroupID IS NULL finds products that have no component group,
            ' or no components, for their sale mode on that date. The loop below moves them to the
            ' default sale mode, so their default recipe is used instead.
            sqlCom = "Select p.* From RealTimeProductForValidSaleMode" & posComID & " p LEFT OUTER JOIN PComponentGroup pg " & _
                    " ON p.ProductID = pg.ProductID AND pg.SaleMode = p.SaleMode AND pg.StartDate <= " & dateStr & _
                    " AND  (pg.EndDate Is NULL OR pg.EndDate >= " & dateStr & ")" & _
                    " LEFT OUTER JOIN ProductComponent pc " & _
                    " ON pc.ProductID = pg.ProductID AND pc.SaleMode = p.SaleMode AND pc.PGroupID = pg.PGroupID" & _
                    " Where pc.PGroupID IS NULL AND p.SaleMode <> " & defaultSaleModeForComponent
            reCheckDT = dbUtil.List(sqlCom, objCnn)
            For i = 0 To reCheckDT.Rows.Count - 1
                sqlCom = "Update RealTimeProductForValidSaleMode" & posComID & " Set SaleMode = " & defaultSaleModeForComponent & " Where ProductID = " & reCheckDT.Rows(i)("ProductID") & " AND SaleMode = " & reCheckDT.Rows(i)("SaleMode")
                dbUtil.sqlExecute(sqlCom, objCnn)
            Next
        End If

        sqlCom = "Drop Table If Exists RealTimeSelectProductComponent" & posComID & ";"
        dbUtil.sqlExecute(sqlCom, objCnn)
        sqlCom = "Create Table If Not Exists RealTimeSelectProductComponent" & posComID & " (ProductID int NOT NULL, ProductSetType int NOT NULL, MaterialID int NOT NULL, MaterialCode varchar(50) NULL, " & _
                        " MaterialName varchar(100) NULL, UseAmount decimal(18,4), MinimumStock decimal(18,4)); "
        dbUtil.sqlExecute(sqlCom, objCnn)
        ' The first half of the UNION takes ordinary products (ProductSet 0) straight from their
        ' active recipe. The second half treats each component of a set product (ProductSet 1) as
        ' a child product and expands that child's own recipe one level, multiplying the amounts.
        ' For example, a set using 2 of a child that uses 0.5 of a material yields a UseAmount of
        ' 1.0.
        sqlCom = "Insert INTO RealTimeSelectProductComponent" & posComID & "(ProductID, ProductSetType, MaterialID, MaterialCode, " & _
                    " MaterialName, UseAmount, MinimumStock) Select pc.ProductID, p.ProductSet, pc.MaterialID, m.MaterialCode, m.MaterialName, pc.MaterialAmount, m.MinimumStock" & _
                    " From RealTimeProductForValidSaleMode" & posComID & " rp, Products p, ProductComponent pc, PComponentGroup pg, Materials m" & _
                    " Where pg.ProductID = rp.ProductID AND pg.SaleMode = rp.SaleMode AND pg.PGroupID = pc.PGroupID AND pg.ProductID = pc.ProductID AND " & _
                    " pg.SaleMode = pc.SaleMode AND pg.StartDate <= " & dateStr & " AND (pg.EndDate IS NULL OR pg.EndDate >= " & dateStr & ") AND " & _
                    " m.MaterialID = pc.MaterialID AND p.ProductID = rp.ProductID AND p.ProductSet = " & 0 & " UNION Select pc.ProductID, p.ProductSet, pc2.MaterialID, m.MaterialCode, m.MaterialName, (pc2.MaterialAmount * pc.MaterialAmount), m.MinimumStock" & _
                    " From RealTimeProductForValidSaleMode" & posComID & " rp, Products p, ProductComponent pc, PComponentGroup pg, " & _
                    " ProductComponent pc2, PComponentGroup pg2, Materials m" & _
                    " Where pg.ProductID = rp.ProductID AND pg.SaleMode = rp.SaleMode AND pg.PGroupID = pc.PGroupID AND pg.ProductID = pc.ProductID AND " & _
                    " pg.SaleMode = pc.SaleMode AND pg.StartDate <= " & dateStr & " AND (pg.EndDate IS NULL OR pg.EndDate >= " & dateStr & ") AND " & _
                    " pc.MaterialID = pg2.ProductID AND pg2.PGroupID = pc2.PGroupID AND pg2.ProductID = pc2.ProductID AND pg2.SaleMode = pc2.SaleMode AND " & _
                    " pg2.StartDate <= " & dateStr & " AND (pg2.EndDate IS NULL OR pg2.EndDate >= " & dateStr & ") AND " & _
                    " m.MaterialID = pc2.MaterialID AND p.ProductID = pg.ProductID AND p.ProductSet = " & 1
        dbUtil.sqlExecute(sqlCom, objCnn)
        ' Adds every other product, outside strPID, that uses any of the same materials, with the
        ' same one-level set expansion. Today's sales of those products then also reduce stock in
        ' the order sum below. These rows carry no MaterialCode or MaterialName. The final select
        ' keeps only strPID products, so they never appear in the result.
        sqlCom = "Insert INTO RealTimeSelectProductComponent" & posComID & "(ProductID, ProductSetType, MaterialID, UseAmount, MinimumStock)" & _
                    " Select Distinct pc.ProductID, p.ProductSet, pc.MaterialID, pc.MaterialAmount, m.MinimumStock" & _
                    " From RealTimeSelectProductComponent" & posComID & " s, Products p, ProductComponent pc, PComponentGroup pg, Materials m" & _
                    " Where s.MaterialID = pc.MaterialID AND pg.ProductID NOT IN (" & strPID & ") AND" & _
                    " pg.SaleMode = pc.SaleMode AND pg.PGroupID = pc.PGroupID AND pg.ProductID = pc.ProductID AND " & _
                    " pg.StartDate <= " & dateStr & " AND (pg.EndDate IS NULL OR pg.EndDate >= " & dateStr & ") AND " & _
                    " m.MaterialID = pc.MaterialID AND p.ProductID = pg.ProductID AND p.ProductSet = " & 0 & " UNION Select Distinct pc.ProductID, p.ProductSet, pc2.MaterialID, (pc2.MaterialAmount * pc.MaterialAmount), m.MinimumStock" & _
                    " From RealTimeSelectProductComponent" & posComID & " s, Products p, ProductComponent pc, PComponentGroup pg, " & _
                    " ProductComponent pc2, PComponentGroup pg2, Materials m" & _
                    " Where s.MaterialID = pc2.MaterialID AND pg.ProductID NOT IN (" & strPID & ") AND" & _
                    " pg.PGroupID = pc.PGroupID AND pg.ProductID = pc.ProductID AND " & _
                    " pg.StartDate <= " & dateStr & " AND (pg.EndDate IS NULL OR pg.EndDate >= " & dateStr & ") AND " & _
                    " pc.MaterialID = pg2.ProductID AND pg2.PGroupID = pc2.PGroupID AND pg2.ProductID = pc2.ProductID AND " & _
                    " pg2.StartDate <= " & dateStr & " AND (pg2.EndDate IS NULL OR pg2.EndDate >= " & dateStr & ") AND " & _
                    " m.MaterialID = pc2.MaterialID AND p.ProductID = pg.ProductID AND p.ProductSet = " & 1
        dbUtil.sqlExecute(sqlCom, objCnn)
        ' The index on MaterialID serves the material joins that follow.
        sqlCom = "ALTER TABLE RealTimeSelectProductComponent" & posComID & " ADD INDEX MaterialSelectComponentIndex (MaterialID);"
        dbUtil.sqlExecute(sqlCom, objCnn)

        sqlCom = "Drop Table If Exists RealTimeSelectMaterial" & posComID & ";"
        dbUtil.sqlExecute(sqlCom, objCnn)
        sqlCom = "Create Table If Not Exists RealTimeSelectMaterial" & posComID & " (MaterialID int NOT NULL PRIMARY KEY); "
        dbUtil.sqlExecute(sqlCom, objCnn)
        ' The PRIMARY KEY and DISTINCT give one row per material, and MaterialID > 0 drops zero or
        ' negative IDs. The document sums below join on this list.
        sqlCom = "Insert INTO RealTimeSelectMaterial" & posComID & "(MaterialID)" & _
                    "Select Distinct MaterialID From RealTimeSelectProductComponent" & posComID & " Where MaterialID > 0 "
        dbUtil.sqlExecute(sqlCom, objCnn)

        sqlCom = "Drop Table If Exists RealTimeCurrentMaterialInStock" & posComID & ";"
        dbUtil.sqlExecute(sqlCom, objCnn)
        sqlCom = "Create Table If Not Exists RealTimeCurrentMaterialInStock" & posComID & " (MaterialID int NOT NULL, CurrentAmount decimal(18,4), ReserveAmount decimal(18,4)); "
        dbUtil.sqlExecute(sqlCom, objCnn)
        sqlCom = "ALTER TABLE RealTimeCurrentMaterialInStock" & posComID & " ADD INDEX MaterialInStockIndex (MaterialID);"
        dbUtil.sqlExecute(sqlCom, objCnn)
        ' First day of the sale month. For a sale date on the 15th, AddDays(-15 + 1) moves back 14
        ' days to the 1st. Stock documents are summed from that day through the sale date.
        saleMonthStr = FormatDateForMySQL(saleDate.AddDays(-saleDate.Day + 1))
        dateStr = FormatDateForMySQL(saleDate)

        ' These rows fill CurrentAmount only. Each line's amount is scaled by its UnitSmallAmount
        ' (small units per unit), so every document is summed in the same unit.
        sqlCom = "Insert INTO RealTimeCurrentMaterialInStock" & posComID & "(MaterialID, CurrentAmount, ReserveAmount) Select dd.ProductID," & _
                        " Sum(MovementInStock * ProductAmount * UnitSmallAmount), 0 From Document d, DocDetail dd, DocumentType dt," & _
                        " RealTimeSelectMaterial" & posComID & " sv" & _
                        " Where d.DocumentID = dd.DocumentID AND d.ShopID = dd.ShopID AND dd.ProductID = sv.MaterialID AND " & _
                        " d.ProductLevelID = " & invID & _
                        " AND d.DocumentTypeID = dt.DocumentTypeID AND d.ShopID = dt.ShopID AND " & _
                        " dt.LangID = 2 AND dt.ComputerID = 0 AND d.DocumentDate >= " & saleMonthStr & " AND " & _
                        " d.DocumentDate <= " & dateStr & " AND d.DocumentStatus = " & 2 & _
                        " Group by dd.ProductID "
        dbUtil.sqlExecute(sqlCom, objCnn)
        ' Second source: documents of type 3 or 6 with status 1 in the same month range go into
        ' ReserveAmount only. They are scaled by UnitSmallAmount like the stock rows.
        sqlCom = "Insert INTO RealTimeCurrentMaterialInStock" & posComID & "(MaterialID, CurrentAmount, ReserveAmount) Select dd.ProductID," & _
                        " 0 , Sum(ProductAmount * UnitSmallAmount) From Document d, DocDetail dd," & _
                        " RealTimeSelectMaterial" & posComID & " sv" & _
                        " Where d.DocumentID = dd.DocumentID AND d.ShopID = dd.ShopID AND dd.ProductID = sv.MaterialID AND " & _
                        " d.ProductLevelID = " & invID & _
                        " AND d.DocumentTypeID IN (" & 3 & ", " & 6 & ")" & _
                        " AND d.DocumentDate >= " & saleMonthStr & " AND d.DocumentDate <= " & dateStr & " AND " & _
                        " d.DocumentStatus = " & 1 & _
                        " Group by dd.ProductID "
        dbUtil.sqlExecute(sqlCom, objCnn)
        ' saleMonthStr is reused to hold the order-status list "1, 5" for the IN clause below. It
        ' no longer holds a date.
        saleMonthStr = CStr(1) & ", " & CStr(5)
        ' Third source: today's front orders with status 1 or 5 for the shop equal to invID. Each
        ' line's Amount times the material's UseAmount is subtracted from CurrentAmount. For
        ' example, 3 portions at 0.2 each add -0.6. Because a material can have several source
        ' rows, the final select sums them.
        sqlCom = "Insert INTO RealTimeCurrentMaterialInStock" & posComID & "(MaterialID, CurrentAmount, ReserveAmount) Select sv.MaterialID," & _
                        " Sum(od.Amount * sv.UseAmount * -1), 0 From OrderTransactionFront ot, OrderDetailFront od, RealTimeSelectProductComponent" & posComID & " sv" & _
                        " Where ot.TransactionID = od.TransactionID AND ot.ComputerID = od.ComputerID AND " & _
                        " ot.SaleDate = " & dateStr & _
                        " AND od.ProductID = sv.ProductID AND " & _
                        " od.OrderStatusID IN (" & saleMonthStr & ")" & _
                        " AND ot.ShopID = " & invID & _
                        " Group by sv.MaterialID "
        dbUtil.sqlExecute(sqlCom, objCnn)

        ' Joins requested products to their material rows and left-joins the stock rows, so a
        ' material with no movement at all comes back with NULL sums rather than being dropped.
        ' Grouping adds up the up to three source rows per material.
        sqlCom = "Select p.ProductID, p.ProductCode, p.ProductName, p.ProductSetType, s.MaterialID, s.MaterialCode, s.MaterialName, " & _
                        " s.UseAmount, s.MinimumStock, Sum(CurrentAmount) as CurrentAmount, Sum(ReserveAmount) as ReserveAmount, 0 as AlreadyProcess" & _
                        " From Products p INNER JOIN RealTimeProductForValidSaleMode" & posComID & " rp ON rp.ProductID = p.ProductID " & _
                        " INNER JOIN RealTimeSelectProductComponent" & posComID & " s " & _
                        " ON rp.ProductID = s.ProductID" & _
                        " LEFT OUTER JOIN RealTimeCurrentMaterialInStock" & posComID & " cm " & _
                        " ON cm.MaterialID = s.MaterialID Where s.ProductID IN (" & strPID & ")" & _
                        " Group by p.ProductID, p.ProductCode, p.ProductName, p.ProductSetType, s.MaterialID, s.MaterialCode, s.MaterialName, " & _
                        " s.UseAmount, s.MinimumStock "
        reCheckDT = dbUtil.List(sqlCom, objCnn)
        '-----------Delete Select Temp table---------
        sqlCom = "Drop Table If Exists RealTimeProductForValidSaleMode" & posComID & ";"
        ' The result is already held in reCheckDT, so all four scratch tables are dropped before
        ' returning.
        dbUtil.sqlExecute(sqlCom, objCnn)
        sqlCom = "Drop Table If Exists RealTimeSelectProductComponent" & posComID & ";"
        dbUtil.sqlExecute(sqlCom, objCnn)
        sqlCom = "Drop Table If Exists RealTimeCurrentMaterialInStock" & posComID & ";"
        dbUtil.sqlExecute(sqlCom, objCnn)
        sqlCom = "Drop Table If Exists RealTimeSelectMaterial" & posComID & ";"
        dbUtil.sqlExecute(sqlCom, objCnn)

        Return reCheckDT
    End Function
#End Region


#Region "Update Order Detail"
    ''' <summary>
    ''' Writes seatID into the StaffID column of the listed lines of one transaction, inside the
    ''' caller's transaction. groupOfOrderID is pasted into IN (...) as is, so it must be a
    ''' non-empty comma-separated list of numeric OrderDetailIDs. Returns what dbUtil.sqlExecute
    ''' returns.
    ''' </summary>
    Public Shared Function UpdateSeatIDInOrderDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal groupOfOrderID As String, ByVal transID As Integer, ByVal transComID As Integer, ByVal seatID As Integer) As Integer
        Dim sqlCom As String
        'Update all order detail for a group
        sqlCom = "Update OrderDetailFront Set StaffID = " & seatID & " Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND " & _
                    " OrderDetailID IN (" & groupOfOrderID & ") "
        Return dbUtil.sqlExecute(sqlCom, objCnn, objTrans)
    End Function

    ''' <summary>
    ''' Same pattern as the seat update, but sets OrderGroupID for the listed lines. The same
    ''' non-empty ID list is required.
    ''' </summary>
    Public Shared Function UpdateGroupNoInOrderDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal groupOfOrderID As String, ByVal transID As Integer, ByVal transComID As Integer, ByVal groupID As Integer) As Integer
        Dim sqlCom As String
        'Update all order detail for a group
        sqlCom = "Update OrderDetailFront Set OrderGroupID = " & groupID & " Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND " & _
                    " OrderDetailID IN (" & groupOfOrderID & ") "
        Return dbUtil.sqlExecute(sqlCom, objCnn, objTrans)
    End Function
#End Region

    ''' <summary>
    ''' A groupID of 0 skips the WHERE clause and returns every mapping row. Any other value filters
    ''' on GroupNo.
    ''' </summary>
    Public Shared Function GetOrderGroupNoMapping(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal groupID As Integer) As DataTable
        Dim sqlCom As String

        sqlCom = "Select * From OrderGroupNoMapping "
        If groupID <> 0 Then
            sqlCom &= "Where GroupNo = " & groupID
        End If
        Return dbUtil.List(sqlCom, objCnn)
    End Function

    ''' <summary>
    ''' Sums CalculatePrice from the price-calculation table for the transaction's lines with
    ''' VATType 2, leaving out lines with status 3 or 4. Lines with no row in that table add
    ''' nothing. SUM over no rows yields NULL, which, like an empty table, is returned as 0.
    ''' </summary>
    Public Shared Function GetSalePriceForCalculateExclueVAT(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Decimal
        Dim sqlCom As String
        Dim orderTable As DataTable
        sqlCom = "Select Sum(CalculatePrice) as SalePrice" & _
                " From OrderDetailFront od, OrderDetailPriceCalculateTemp opct Where od.TransactionID = " & transID & " AND od.ComputerID = " & transComID & _
                " AND  od.TransactionID = opct.TransactionID AND od.ComputerID = opct.ComputerID" & _
                " AND od.OrderDetailID = opct.OrderID AND " & _
                " od.OrderStatusID NOT IN (" & 3 & ", " & 4 & ") AND od.VATType = " & 2
        orderTable = dbUtil.List(sqlCom, objCnn)
        If orderTable.Rows.Count = 0 OrElse IsDBNull(orderTable.Rows(0)("SalePrice")) Then
            Return 0
        Else
            Return CDec(orderTable.Rows(0)("SalePrice"))
        End If
    End Function


#Region "Update Deposit To Product"
    ''' <summary>
    ''' Sets the line's status and puts the deposit already paid into both Price and RetailPrice,
    ''' and clears VoidStaffID. updateDate is pasted into the SQL as is, so it must already be a
    ''' MySQL date literal. The line's row in the price-calculation table is then deleted, so the
    ''' VAT sum above stops counting it. The return value is the first update's row count only.
    ''' </summary>
    Public Shared Function UpdateDepositToProductOrderDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal transID As Integer, ByVal comID As Integer, ByVal orderID As Integer, ByVal orderStatusID As Integer, ByVal alreadyDepositPrice As Decimal, ByVal updateDate As String) As Integer
        Dim sqlCom As String
        sqlCom = "Update OrderDetailFront Set OrderStatusID = " & orderStatusID & ", Price = " & alreadyDepositPrice & ", RetailPrice = " & alreadyDepositPrice & ", VoidStaffID = 0, SubmitOrderDateTime = " & updateDate & " Where TransactionID = " & transID & " AND ComputerID = " & comID & " AND OrderDetailID = " & orderID
        Dim rowsAffected As Integer = dbUtil.sqlExecute(sqlCom, objCnn)
        sqlCom = "Delete From OrderDetailPriceCalculateTemp Where TransactionID = " & transID & " AND ComputerID = " & comID & " AND OrderID = " & orderID
        dbUtil.sqlExecute(sqlCom, objCnn)
        Return rowsAffected
    End Function
#End Region

    ''' <summary>
    ''' Turns an order line into a bonus line. Status 5 is set with the new unit price and amount,
    ''' the line is tagged with the promotion, and further discounts are blocked. The matching
    ''' promotion discount row gets the new discount and sale price. In the price-calculation row,
    ''' amounts and totals are replaced and every discount column is zeroed, so CalculatePrice
    ''' equals salePrice. Status 5 lines also count as sold in the stock method's order sum. Returns
    ''' the last update's result.
    ''' </summary>
    Public Shared Function ConvertNPromotionToBonusOrder(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal orderID As Integer, ByVal bonusAmount As Decimal, ByVal pricePerUnit As Decimal, ByVal totalRetailPrice As Decimal, ByVal totalPrice As Decimal, ByVal discountPrice As Decimal, ByVal salePrice As Decimal, ByVal promoID As Integer) As Integer
        Dim sqlCom As String
        sqlCom = "Update OrderDetailFront Set OrderStatusID = " & 5 & ", Price = " & pricePerUnit & ", Amount = " & bonusAmount & ", PromotionNPriceID = " & promoID & ", DiscountAllow = 0 Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND OrderDetailID = " & orderID
        dbUtil.sqlExecute(sqlCom, objCnn)
        sqlCom = "Update OrderPromotionDiscountDetailFront Set DiscountPrice = " & discountPrice & ", PriceAfterDiscount = " & salePrice & " Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND OrderDetailID = " & orderID & " AND PriceGroupID = " & promoID
        dbUtil.sqlExecute(sqlCom, objCnn)
        sqlCom = "Update OrderDetailPriceCalculateTemp Set FoodAmount = " & bonusAmount & ", FoodTotalPrice = " & totalPrice & ", FoodRetailPrice = " & _
                     totalRetailPrice & ",  CalculatePrice = " & salePrice & ", PricePromotionDiscount = 0,  MemberDiscount = 0, StaffDiscount = 0, CouponDiscount = 0, VoucherDiscount = 0, OtherPercentDiscount = 0, EachProductOtherDiscount = 0, " & _
                     " PricePromotionDiscount = 0" & _
                      " Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND OrderID = " & orderID
        Return dbUtil.sqlExecute(sqlCom, objCnn)
    End Function

    ''' <summary>
    ''' Tags the listed lines with the promotion and sets DiscountAllow to 0, without changing
    ''' status or price. orderID is a comma-separated ID list pasted into IN (...), so it must not
    ''' be empty.
    ''' </summary>
    Public Shared Function SetNPromotionIDForOrderToBonusProduct(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal orderID As String, ByVal promoID As Integer) As Integer
        Dim sqlCom As String
        sqlCom = "Update OrderDetailFront Set PromotionNPriceID = " & promoID & ", DiscountAllow = 0 Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND OrderDetailID IN (" & orderID & ") "
        Return dbUtil.sqlExecute(sqlCom, objCnn)
    End Function


End Class
