' Shared data-access helpers for a point-of-sale discount module; each builds a SQL string and
' runs it through the supplied CDBUtil on the given MySQL connection. Writes go through sqlExecute
' and reads go through List, which returns a DataTable. Most helpers act on one open transaction,
' identified by the pair TransactionID and ComputerID. They touch its header in
' OrderTransactionFront, its per-order promotion discount rows, the scratch table
' OrderCalculateNPromotionToBonusProductTemp and the SCD discount detail tables.
' InsertMissingOrderDiscountDetail works instead on the non-front tables for a whole sale day.
' StringForSCDOrderDetail and InsertGroupOfDataInSCDOrderDetail work as a pair to build one
' multi-row insert.
Imports pRoMiSeUtil.pRoMiSeUtil
Imports MySql.Data.MySqlClient

Partial Class POSDiscountMySQL

    ''' <summary>
    ''' Overwrites only TransactionName on the header row of the transaction; the member ID and
    ''' price group columns are left unchanged, unlike UpdateMemberDataInTransaction.
    ''' </summary>
    Public Shared Function UpdateMemberNameInTransaction(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal memberName As String) As Integer
        Dim strSQL As String
        strSQL = "Update OrderTransactionFront Set TransactionName = '" & ReplaceSuitableStringForSQL(memberName) & "'" & _
                " Where TransactionID = " & transID & " AND ComputerID = " & transComID
        Return dbUtil.sqlExecute(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' Packs two flags into the single IsCalculateServiceCharge column as a code from 0 to 3, so
    ''' any reader of that column must decode both flags from it.
    ''' </summary>
    Public Shared Function UpdateIsCalculateServiceChargeAndIsCalculateExcludeVATInOrderTransacion(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal isCalculateServiceCharge As Boolean, ByVal isSkipCalculateExcludeVAT As Boolean) As Integer
        Dim strSQL As String
        Dim isCal As Integer
        ' Mapping: service charge on and VAT skip off gives 1, both off gives 0, both on gives 2,
        ' and service charge off with VAT skip on falls to the Else branch and gives 3.
        If isCalculateServiceCharge = True And isSkipCalculateExcludeVAT = False Then
            isCal = 1
        ElseIf isCalculateServiceCharge = False And isSkipCalculateExcludeVAT = False Then
            isCal = 0
        ElseIf isCalculateServiceCharge = True And isSkipCalculateExcludeVAT = True Then
            isCal = 2
        Else
            isCal = 3
        End If

        strSQL = "Update OrderTransactionFront Set IsCalculateServiceCharge = " & isCal & _
                " Where TransactionID = " & transID & " AND ComputerID = " & transComID
        Return dbUtil.sqlExecute(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' notIncludeOrderID is placed inside NOT IN ( ) as is, so it must hold at least one
    ''' comma-separated ID or the SQL will not parse. Rows with a zero DiscountPrice are skipped.
    ''' </summary>
    Public Shared Function GetOrderPromotionDiscountDetailByDiscountOrdering(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objcnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal discountTypeID As Integer, ByVal notIncludeOrderID As String) As DataTable
        Dim strSQL As String
        strSQL = "Select * From OrderPromotionDiscountDetailFront Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND TypeID = " & discountTypeID & " AND DiscountPrice <> 0 AND " & _
        " OrderDetailID NOT IN (" & notIncludeOrderID & ") Order By TypeID, DiscountNo DESC, OrderDetailID DESC "
        Return dbUtil.List(strSQL, objcnn)
    End Function

    ''' <summary>
    ''' Stores calDiscountFrom unchanged in CalculateProductFromMainPrice; the meaning of its values
    ''' is decided by the code that reads the column.
    ''' </summary>
    Public Shared Function UpdateCalculateProductFrom(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal calDiscountFrom As Integer) As Integer
        Dim strSQL As String
        strSQL = "Update OrderTransactionFront Set CalculateProductFromMainPrice = " & calDiscountFrom & _
                " Where TransactionID = " & transID & " AND ComputerID = " & transComID
        Return dbUtil.sqlExecute(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' groupOfPromoID is a comma-separated list of PriceGroupID values and must not be empty,
    ''' because it goes directly inside IN ( ).
    ''' </summary>
    Public Shared Function DeletePromotionInPayByVoucherFront(ByVal dbutil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal groupOfPromoID As String) As Integer
        Dim intResult As Integer
        Dim strSQL As String

        strSQL = "Delete From PayByVoucherFront Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND PriceGroupID IN (" & groupOfPromoID & ") "
        dbutil.sqlExecute(strSQL, objCnn)

        Return intResult
    End Function

    ''' <summary>
    ''' Sets the name, the member discount ID and the member price group in one statement, so the
    ''' three columns change together.
    ''' </summary>
    Public Shared Function UpdateMemberDataInTransaction(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal memberID As Integer, ByVal memberPriceID As Integer, ByVal memberName As String) As Integer
        Dim strSQL As String
        strSQL = "Update OrderTransactionFront Set TransactionName = '" & ReplaceSuitableStringForSQL(memberName) & "' , MemberDiscountID = " & memberID & _
                ", MemberPriceGroupID = " & memberPriceID & " Where TransactionID = " & transID & " AND ComputerID = " & transComID
        Return dbUtil.sqlExecute(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' Joins each scratch row with its OrderDetailFront row to add the ordered amount, the sale and
    ''' retail prices and the submit time, with rows ordered by OrderDetailID. Only the od side is
    ''' filtered by transaction, and the join keys carry that filter to the scratch rows.
    ''' </summary>
    Public Shared Function GetOrderNPromoConvertToBonusProductForCalculateSummary(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As DataTable
        Dim strSQL As String
        strSQL = "Select oc.*, od.Amount as OrderAmount, od.Price, od.RetailPrice, od.SubmitOrderDateTime From OrderCalculateNPromotionToBonusProductTemp oc, OrderDetailFront od Where od.ComputerID = oc.ComputerID AND od.TransactionID = oc.TransactionID AND od.OrderDetailID = oc.OrderDetailID AND " & _
            " od.TransactionID = " & transID & " AND od.ComputerID = " & transComID & " Order By oc.OrderDetailID "
        Return dbUtil.List(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' Returns True when any order in the scratch table also has a promotion discount row from a
    ''' different price group in OrderPromotionDiscountDetailFront. Only the row count is used, not
    ''' the selected columns.
    ''' </summary>
    Public Shared Function CheckOrderNPromoConvertToBonusProductHasOtherPromotion(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Boolean
        Dim dtData As DataTable
        Dim strSQL As String
        strSQL = "Select oc.*, od.PriceGroupID From OrderCalculateNPromotionToBonusProductTemp oc, OrderPromotionDiscountDetailFront od Where od.ComputerID = oc.ComputerID AND od.TransactionID = oc.TransactionID AND od.OrderDetailID = oc.OrderDetailID AND " & _
        " od.TransactionID = " & transID & " AND od.ComputerID = " & transComID & " AND od.PriceGroupID <> oc.PriceGroupID  Order By oc.OrderDetailID "
        dtData = dbUtil.List(strSQL, objCnn)
        If dtData.Rows.Count = 0 Then Return False

        Return True
    End Function

    ''' <summary>
    ''' Removes only the zero-value promotion rows of the listed price groups; rows that carry an
    ''' actual discount amount stay.
    ''' </summary>
    Public Shared Function DeleteOrderPromotionDiscountForNPromoConvertToBonusProduct(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal groupOfPromoID As String) As Integer
        Dim strSQL As String
        strSQL = "Delete From OrderPromotionDiscountDetailFront Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND PriceGroupID IN (" & _
        groupOfPromoID & ") AND DiscountPrice = 0 "
        Return dbUtil.sqlExecute(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' discountType is a comma-separated list of TypeID values. The price groups found under those
    ''' types decide which scratch rows are deleted.
    ''' </summary>
    Public Shared Function DeleteDataInOrderNPromoConvertToBonusProductFromDiscountType(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal discountType As String) As Integer
        Dim dt As DataTable
        Dim i As Integer
        Dim strSQL As String
        Dim groupOfPromoID As String

        strSQL = "Select Distinct PriceGroupID From OrderPromotionDiscountDetailFront Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND TypeID IN (" & discountType & ") "
        dt = dbUtil.List(strSQL, objCnn)
        ' With no matching groups it returns 0 before building the IN list, so an empty list never
        ' reaches the SQL below.
        If dt.Rows.Count = 0 Then Return 0

        groupOfPromoID = ""
        For i = 0 To dt.Rows.Count - 1
            ' Builds a list with a trailing separator. For example, groups 5 and 7 give "5, 7, ",
            ' and Mid with Len minus 2 then cuts it to "5, 7".
            groupOfPromoID = groupOfPromoID & dt.Rows(i).Item("PriceGroupID") & ", "
        Next

        strSQL = "Delete From OrderCalculateNPromotionToBonusProductTemp Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND PriceGroupID IN (" & _
        Mid(groupOfPromoID, 1, Len(groupOfPromoID) - 2) & ")"
        Return dbUtil.sqlExecute(strSQL, objCnn)
    End Function

    Public Shared Function DeleteDataInOrderNPromoConvertToBonusProduct(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal promoID As Integer) As Integer
        Dim strSQL As String
        strSQL = "Delete From OrderCalculateNPromotionToBonusProductTemp Where TransactionID = " & transID & " AND ComputerID = " & transComID
        ' A promoID of 0 removes every scratch row of the transaction; any other value removes
        ' only that price group.
        If promoID <> 0 Then
            strSQL = strSQL & " AND PriceGroupID = " & promoID
        End If
        Return dbUtil.sqlExecute(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' Adds one scratch row that links an order to a promotion price group with its promo amount
    ''' and discount price. No existing row is checked, so callers clear earlier rows first if
    ''' duplicates matter.
    ''' </summary>
    Public Shared Function InsertDataToOrderNPromoConvertToBonusProduct(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal orderID As Integer, ByVal promoID As Integer, ByVal promoAmount As Decimal, ByVal discountPrice As Decimal) As Integer
        Dim strSql As String
        strSql = "Insert INTO OrderCalculateNPromotionToBonusProductTemp(TransactionID, ComputerID, OrderDetailID, PriceGroupID, " & _
                " PromoAmount, DiscountPrice) VALUES(" & transID & ", " & transComID & ", " & orderID & ", " & promoID & ", " & promoAmount & ", " & discountPrice & ") "
        Return dbUtil.sqlExecute(strSql, objCnn)
    End Function

    ''' <summary>
    ''' Rebuilds the OrderDiscountDetail rows for sold orders that have none. It collects the
    ''' missing order keys in a scratch table, totals each order's promotion rows by type and
    ''' inserts one discount-detail row per order. The scratch table name ends in posComID, so each
    ''' POS computer uses its own copy. saleDate is spliced in as is, so it must already be a valid
    ''' SQL literal.
    ''' </summary>
    Public Shared Function InsertMissingOrderDiscountDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal saleDate As String, ByVal shopID As Integer, ByVal posComID As Integer) As Integer
        Dim strSQL As String
        ' The scratch table is dropped first so that rows left from an earlier run are not
        ' processed again.
        strSQL = "Drop Table If Exists CheckMissigOrderDiscountDetail" & posComID & ";"
        dbUtil.sqlExecute(strSQL, objCnn)
        strSQL = "Create Table If Not Exists CheckMissigOrderDiscountDetail" & posComID & " (TransactionID int Not Null, ComputerID int Not Null, OrderDetailID int NOT NULL); "
        dbUtil.sqlExecute(strSQL, objCnn)

        Dim sStatus As String
        sStatus = 3 & ", " & 4
        ' Selects order lines of receipted transactions (ReceiptID not 0) on that day and shop,
        ' excluding status 3 and 4. The LEFT JOIN with the IS NULL test keeps only lines that have
        ' no OrderDiscountDetail row.
        strSQL = "Insert INTO CheckMissigOrderDiscountDetail" & posComID & "(TransactionID, ComputerID, OrderDetailID)" & _
                " Select od.TransactionID, od.ComputerID, od.OrderDetailID From OrderTransaction ot INNER JOIN OrderDetail od ON ot.TransactionID = od.TransactionID AND ot.ComputerID = od.ComputerID " & _
                " LEFT OUTER JOIN OrderDiscountDetail odd ON od.TransactionID = odd.TransactionID AND od.ComputerID = odd.ComputerID AND od.OrderDetailID = odd.OrderDetailID" & _
                " Where ot.SaleDate = " & saleDate & " AND ot.ShopID = " & shopID & " AND ot.ReceiptID <> 0 AND " & _
                " od.OrderStatusID NOT IN (" & sStatus & ") AND odd.OrderDetailID IS NULL "
        dbUtil.sqlExecute(strSQL, objCnn)

        Dim dtOrder, dtPromo As DataTable
        strSQL = "Select od.* From OrderDetail od, CheckMissigOrderDiscountDetail" & posComID & " c Where od.OrderDetailID = c.OrderDetailID AND od.TransactionID = c.TransactionID AND od.ComputerID = c.ComputerID "
        dtOrder = dbUtil.List(strSQL, objCnn)
        ' Promotion rows are loaded in one query for all missing orders and then filtered in
        ' memory per order, instead of querying once per order.
        If dtOrder.Rows.Count > 0 Then
            strSQL = "Select od.* From OrderPromotionDiscountDetail od, CheckMissigOrderDiscountDetail" & posComID & " c Where od.OrderDetailID = c.OrderDetailID AND od.TransactionID = c.TransactionID AND od.ComputerID = c.ComputerID "
            dtPromo = dbUtil.List(strSQL, objCnn)

            Dim i, j As Integer
            Dim total As Decimal
            Dim memDis, staffDis, couponDis, percentOtherDis, voucherDis, promoPriceDis As Decimal
            Dim dr() As DataRow
            ' The accumulators are reset for each order so that amounts do not carry over from one
            ' order to the next.
            For i = 0 To dtOrder.Rows.Count - 1
                memDis = 0
                staffDis = 0
                couponDis = 0
                percentOtherDis = 0
                total = 0
                voucherDis = 0
                promoPriceDis = 0
                dr = dtPromo.Select("TransactionID = " & dtOrder.Rows(i).Item("TransactionID") & " AND ComputerID = " & dtOrder.Rows(i).Item("ComputerID") & " AND OrderDetailID = " & dtOrder.Rows(i).Item("OrderDetailID"))
                For j = 0 To dr.Length - 1
                    ' TypeID 1 goes to MemberDiscount, 2 to PricePromotionDiscount, 3 to
                    ' StaffDiscount, 4 to CouponDiscount and 5 to VoucherDiscount. Type 6 goes to
                    ' OtherPercentDiscount when the row has a non-zero OtherPercentDiscount, and
                    ' otherwise joins every other type in EachProductOtherDiscount.
                    Select Case dr(j).Item("TypeID")
                        Case Is = 1
                            memDis = memDis + dr(j).Item("DiscountPrice")

                        Case Is = 3
                            staffDis = staffDis + dr(j).Item("DiscountPrice")

                        Case Is = 4
                            couponDis = couponDis + dr(j).Item("DiscountPrice")

                        Case Is = 5
                            voucherDis = voucherDis + dr(j).Item("DiscountPrice")

                        Case Is = 2
                            promoPriceDis = promoPriceDis + dr(j).Item("DiscountPrice")

                        Case Is = 6
                            If dr(j).Item("OtherPercentDiscount") <> 0 Then
                                percentOtherDis = percentOtherDis + dr(j).Item("DiscountPrice")
                            Else
                                total = total + dr(j).Item("DiscountPrice")
                            End If

                        Case Else
                            total = total + dr(j).Item("DiscountPrice")
                    End Select
                Next

                Dim totalSale, totalRetail, totalDis As Decimal
                ' Example: Amount 2, Price 50 and RetailPrice 60 give totalSale 100 and
                ' totalRetail 120. A member discount of 10 and a coupon of 5 then give totalDis
                ' 85.
                totalSale = dtOrder.Rows(i).Item("Amount") * dtOrder.Rows(i).Item("Price")
                totalRetail = dtOrder.Rows(i).Item("Amount") * dtOrder.Rows(i).Item("RetailPrice")
                totalDis = totalSale - memDis - staffDis - couponDis - percentOtherDis - total - voucherDis - promoPriceDis

                ' The discounted net totalDis is stored as SalePrice, and the undiscounted
                ' totalSale is stored as TotalPrice.
                strSQL = "Insert INTO OrderDiscountDetail(TransactionID, ComputerID, OrderDetailID, FoodID, MemberDiscount," & _
                        " StaffDiscount, CouponDiscount, OtherPercentDiscount, EachProductOtherDiscount, VoucherDiscount, PricePromotionDiscount, SalePrice," & _
                        " TotalRetailPrice, TotalPrice) VALUES(" & dtOrder.Rows(i).Item("TransactionID") & ", " & dtOrder.Rows(i).Item("ComputerID") & ", " & dtOrder.Rows(i).Item("OrderDetailID") & ", " & _
                        dtOrder.Rows(i).Item("ProductID") & ", " & memDis & ", " & staffDis & ", " & couponDis & ", " & percentOtherDis & ", " & total & ", " & voucherDis & ", " & promoPriceDis & ", " & totalDis & ", " & totalRetail & ", " & totalSale & ") "
                dbUtil.sqlExecute(strSQL, objCnn)
            Next
        End If

        ' The scratch table is dropped again at the end. The function returns 0 whatever number of
        ' rows were inserted.
        strSQL = "Drop Table If Exists CheckMissigOrderDiscountDetail" & posComID & ";"
        dbUtil.sqlExecute(strSQL, objCnn)
        Return 0
    End Function

    ''' <summary>
    ''' An scdID above 0 removes only that SCD entry; 0 or a negative value removes all SCD detail
    ''' rows of the transaction.
    ''' </summary>
    Public Shared Function DeleteSCDDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal scdID As Integer) As Integer
        Dim intResult As Integer
        Dim strSQL As String
        strSQL = "Delete From SCDDiscount_Detail Where TransactionID = " & transID & " AND ComputerID = " & transComID
        If scdID > 0 Then
            strSQL = strSQL & " AND SCDID = " & scdID
        End If
        dbUtil.sqlExecute(strSQL, objCnn)
        Return intResult
    End Function

    Public Shared Function InsertDataInSCDDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal scdID As Integer, ByVal firstName As String, ByVal lastName As String, ByVal citizenID As String, ByVal priceGroupID As Integer) As Integer
        Dim intResult As Integer
        Dim strSQL As String

        ' ZipCode is always written as an empty string, and the name and citizen ID pass through
        ' ReplaceSuitableStringForSQL before being quoted.
        strSQL = "Insert INTO SCDDiscount_Detail(TransactionID, ComputerID, SCDID, FirstName, LastName, CitizenID, ZipCode, PriceGroupID)" & _
                " VALUES(" & transID & ", " & transComID & ", " & scdID & ", '" & _
                ReplaceSuitableStringForSQL(firstName) & "', '" & ReplaceSuitableStringForSQL(lastName) & "', '" & ReplaceSuitableStringForSQL(citizenID) & "', '', " & priceGroupID & ") "
        dbUtil.sqlExecute(strSQL, objCnn)

        Return intResult
    End Function

    Public Shared Function UpdatePriceGroupIDInSCDDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal priceGroupID As Integer) As Integer
        Dim intResult As Integer
        Dim strSQL As String

        ' Sets the same price group on every SCD detail row of the transaction, not on just one
        ' entry.
        strSQL = "Update SCDDiscount_Detail Set PriceGroupID = " & priceGroupID & " Where TransactionID = " & transID & " AND ComputerID = " & transComID
        dbUtil.sqlExecute(strSQL, objCnn)

        Return intResult
    End Function

    Public Shared Function ListSCDDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As DataTable
        Dim strSQL As String
        strSQL = "Select * From SCDDiscount_Detail Where TransactionID = " & transID & " AND ComputerID = " & transComID & " Order By SCDID "
        Return dbUtil.List(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' An orderID above 0 removes only that order's SCD row; otherwise all SCD order rows of the
    ''' transaction go.
    ''' </summary>
    Public Shared Function DeleteSCDOrderDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal orderID As Integer) As Integer
        Dim intResult As Integer
        Dim strSQL As String
        strSQL = "Delete From SCDDiscount_OrderDetail Where TransactionID = " & transID & " AND ComputerID = " & transComID
        If orderID > 0 Then
            strSQL = strSQL & " AND OrderDetailID = " & orderID
        End If
        dbUtil.sqlExecute(strSQL, objCnn)
        Return intResult
    End Function

    ''' <summary>
    ''' groupOfOrderDetail must be one or more tuples from StringForSCDOrderDetail, joined by
    ''' commas. Both functions must get the same dtSCDOrderDetailField, so that the column list here
    ''' and the value count there both include, or both leave out, the three discount columns.
    ''' </summary>
    Public Shared Function InsertGroupOfDataInSCDOrderDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal dtSCDOrderDetailField As DataTable, ByVal groupOfOrderDetail As String) As Integer
        Dim intResult As Integer
        Dim strField As String = ""
        ' The discount columns are added only when the field table has a TotalPrice field;
        ' otherwise the insert names nine columns.
        If POSDBSQLFront.POSUtilSQL.IsFieldNameExist(dtSCDOrderDetailField, "TotalPrice") = True Then
            strField = strField & ", DiscountPrice, DiscountPriceBeforeVAT, DiscountPriceVAT "
        End If

        Dim strSQL As String

        strSQL = "Insert INTO SCDDiscount_OrderDetail(TransactionID, ComputerID, OrderDetailID, PriceGroupID, ProductID, VATType, SalePrice, SalePriceBeforeVAT, SalePriceVAT" & strField & ") VALUES" & groupOfOrderDetail
        dbUtil.sqlExecute(strSQL, objCnn)
        Return intResult
    End Function

    ''' <summary>
    ''' Returns one parenthesised value tuple, with nine values or twelve when TotalPrice exists in
    ''' dtSCDOrderDetailField. The values follow the column order listed in
    ''' InsertGroupOfDataInSCDOrderDetail.
    ''' </summary>
    Public Shared Function StringForSCDOrderDetail(ByVal dtSCDOrderDetailField As DataTable, ByVal transID As Integer, _
                                                ByVal transComID As Integer, ByVal orderID As Integer, ByVal priceGroupID As Integer, ByVal productID As Integer, ByVal vatType As Integer, ByVal salePrice As Decimal, _
                                                ByVal salePriceBeforeVAT As Decimal, ByVal salePriceVAT As Decimal, ByVal discountPrice As Decimal, _
                                                ByVal discountPriceBeforeVAT As Decimal, ByVal discountPriceVAT As Decimal) As String
        Dim strField As String = ""
        If POSDBSQLFront.POSUtilSQL.IsFieldNameExist(dtSCDOrderDetailField, "TotalPrice") = True Then
            strField = strField & ", " & discountPrice & ", " & discountPriceBeforeVAT & ", " & discountPriceVAT
        End If

        Dim strSQL As String
        ' The trailing space lets a caller add a comma and the next tuple directly after it.
        strSQL = "(" & transID & ", " & transComID & ", " & orderID & ", " & priceGroupID & ", " & productID & ", " & vatType & ", " & salePrice & ", " & _
                salePriceBeforeVAT & ", " & salePriceVAT & strField & ") "
        Return strSQL
    End Function
End Class
