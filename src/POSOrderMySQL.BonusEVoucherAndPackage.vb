' These helpers build SQL text from their arguments and run it through the CDBUtil wrapper on the
' given MySQL connection, returning a DataTable for reads and the wrapper's result for writes.
' POSOrderMySQL turns bonus lines back into normal orders. It also summarises, links and checks
' e-voucher purchases for one transaction, keyed by TransactionID plus ComputerID, and reads
' production amount buttons and unprocessed order-process rows. POSPackageMySQL reads the
' components of a package. When a package order is removed, it clears the package detail and
' history rows and stamps package update dates. Methods that take a MySqlTransaction run their
' statements inside it, so the caller commits or rolls back the whole group.
Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl
Imports POSMySQL.POSMasterMySQL
Imports POSMySQL.POSSecurity
Imports POSMySQL.POSDailySaleMySQL
Imports POSMySQL.POSPromotion
Imports POSMySQL.SMSFeatureMySQL
Imports POSCreateCouponVoucherNo.POSRedeemPointAndCoupon
Imports pRoMiSeStaffQueue.StaffQueueMySQL
Imports FrontUtil.clsUtilData

Partial Friend Class POSOrderMySQL

    ''' <summary>
    ''' The order line is reset to a plain order at the given price: status 1, discount allowed,
    ''' keeping its N-promotion so that the next calculation gives it again. Its rows in
    ''' OrderDetailPriceCalculateTemp are then deleted. The returned value comes from the delete only.
    ''' </summary>
    Public Shared Function ConverBonusProductBackToNormalOrder(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal orderID As Integer, ByVal price As Decimal) As Integer
        Dim strSQL As String
        ' Status and discount flag are overwritten whatever they held before, and only the line
        ' matching all three keys is changed.
        strSQL = "Update OrderDetailFront Set Price = " & price & ", OrderStatusID = " & 1
        strSQL &= ", DiscountAllow = 1 "
        strSQL &= "Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND OrderDetailID = " & orderID & " "
        dbUtil.sqlExecute(strSQL, objCnn)

        ' Clearing the stored calculation rows for this line means no price calculated earlier for
        ' it is left behind once its price is set above.
        strSQL = "Delete From OrderDetailPriceCalculateTemp "
        strSQL &= "Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND OrderID = " & orderID & " "
        Return dbUtil.sqlExecute(strSQL, objCnn)
    End Function

    Public Shared Function GetBonusOrderForConvertToNormalOrder(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                           ByVal transID As Integer, ByVal transComID As Integer, ByVal bonusPromoID As String) As DataTable
        Dim strSQL As String
        strSQL = "Select * "
        strSQL &= "From OrderDetailFront "
        ' bonusPromoID is pasted inside IN (...), so the caller passes a comma-separated list such
        ' as "3, 7". Status 1 is the status ConverBonusProductBackToNormalOrder writes, so lines
        ' already converted are returned along with status-5 lines.
        strSQL &= "Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND PromotionNPriceID IN (" & bonusPromoID & ") AND " & _
                    " OrderStatusID IN (" & 5 & ", " & 1 & ") "
        Return dbUtil.List(strSQL, objCnn)
    End Function

#Region "Evoucher"

#Region "Purchase Evoucher when use order option"

    Public Shared Function EVoucher_SummaryPurcaseVoucherByOrder(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                                 ByVal transID As Integer, ByVal transComID As Integer) As DataTable
        Dim strSQL As String
        ' One row comes back per VoucherTypeID, counting and summing only order lines whose
        ' product has an e-voucher setting. The outer join does not filter, but each matching
        ' purchase row repeats its order line. For example, a line with Amount 100 and two
        ' purchase rows gives OrderAmount 200 and NoPurcase 2.
        strSQL = "Select p.VoucherTypeID, Sum(od.Amount) as OrderAmount, Count(*) as NoPurcase " & _
                    " From OrderDetailFront od INNER JOIN ProductEVoucherSetting p ON p.ProductID = od.ProductID  LEFT OUTER JOIN" & _
                            " EVoucher_PurchaseVoucherDetailFront pv ON od.OrderDetailID = pv.OrderDetailID AND " & _
                            " od.ComputerID = pv.ComputerID AND od.TransactionID = pv.TransactionID " & _
                    "Where od.TransactionID = " & transID & " AND od.ComputerID = " & transComID & _
                    " Group by p.VoucherTypeID "

        Return dbUtil.List(strSQL, objCnn)
    End Function

    Public Shared Function EVoucher_GetEVoucherProductSetting(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                              ByVal productID As Integer) As DataTable
        Dim strSQL As String
        ' Returns an empty table when the product has no e-voucher setting.
        strSQL = "Select * From ProductEVoucherSetting Where ProductID = " & productID
        Return dbUtil.List(strSQL, objCnn)
    End Function

    Public Shared Function EVoucher_UpdateOrderIDInEVoucherPurchaseData(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, _
                                                                        ByVal transID As Integer, ByVal transComID As Integer, ByVal newOrderID As Integer) As Integer
        Dim strSQL As String
        ' Purchase rows saved before their order line exists carry OrderDetailID -1. Every such
        ' row of the transaction is moved to newOrderID, so this must run before a second -1 batch
        ' is added, or both batches end up on the same order line.
        strSQL = "Update EVoucher_PurchaseVoucherDetailFront Set OrderDetailID = " & newOrderID & _
                    " Where TransactionID = " & transID & " AND ComputerID = " & transComID & _
                            " AND OrderDetailID = -1 "
        Return dbUtil.sqlExecute(strSQL, objCnn, objTrans)
    End Function

    Public Shared Function EVoucher_UpdateCustomerNameInEVoucherPurchaseData(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                                        ByVal transID As Integer, ByVal transComID As Integer, ByVal customerName As String) As Integer
        Dim strSQL As String
        ' Every purchase row of the transaction gets the same name, whatever order line it belongs
        ' to. The name goes through ReplaceSuitableStringForSQL before it is quoted.
        strSQL = "Update EVoucher_PurchaseVoucherDetailFront Set CustomerName = '" & pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(customerName) & "'" & _
                    " Where TransactionID = " & transID & " AND ComputerID = " & transComID
        Return dbUtil.sqlExecute(strSQL, objCnn)
    End Function

    Public Shared Function EVoucher_GetCustomerNameFromPurchaseEVoucherDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                                              ByVal transID As Integer, ByVal transComID As Integer) As String
        Dim strSQL As String
        Dim dtTmp As DataTable
        ' Because UpdateCustomerName writes one name per transaction, Distinct normally yields a
        ' single row. If several names exist, the first returned row wins.
        strSQL = "Select Distinct CustomerName From EVoucher_PurchaseVoucherDetailFront " & _
                    " Where TransactionID = " & transID & " AND ComputerID = " & transComID
        dtTmp = dbUtil.List(strSQL, objCnn)
        If dtTmp.Rows.Count <> 0 Then
            Return dtTmp.Rows(0)("CustomerName")
        Else
            ' A transaction with no purchase rows yields an empty name rather than Nothing.
            Return ""
        End If
    End Function

    Public Shared Function EVoucher_GetCurrentPurchaseEVoucherDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                                ByVal transID As Integer, ByVal transComID As Integer, ByVal orderID As Integer) As DataTable
        Dim strSQL As String
        ' Grouping by serial collapses repeated serials of this order line into one row each. The
        ' other selected columns then come from one of the grouped rows.
        strSQL = "Select * From EVoucher_PurchaseVoucherDetailFront Where TransactionID = " & transID & " AND ComputerID = " & transComID & _
                    " AND OrderDetailID = " & orderID & _
                    " Group By VoucherSerialNumber "
        Return dbUtil.List(strSQL, objCnn)
    End Function

    Public Shared Function EVoucher_IsVoucherSerialNumberAlreadyPurchaseData(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                                             ByVal transID As Integer, ByVal transComID As Integer, _
                                                                             ByVal orderID As Integer, ByVal voucherSerialNo As String) As Boolean
        Dim strSQL As String
        Dim dtTmp As DataTable
        ' The front table and EVoucher_PurchaseVoucherDetail are both searched, and each excludes
        ' the exact line being edited. Re-checking a serial already on transaction 10, computer 2,
        ' order 5 for that same line returns False, while any other line holding it returns True.
        strSQL = "Select TransactionID, ComputerID, OrderDetailID, VoucherSerialNumber From EVoucher_PurchaseVoucherDetailFront Where" & _
                            " VoucherSerialNumber = '" & pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(voucherSerialNo) & "' AND " & _
                            " NOT (TransactionID = " & transID & " AND ComputerID = " & transComID & _
                                " AND OrderDetailID = " & orderID & ")  "
        strSQL &= "UNION Select TransactionID, ComputerID, OrderDetailID, VoucherSerialNumber From EVoucher_PurchaseVoucherDetail Where" & _
                " VoucherSerialNumber = '" & pRoMiSeUtil.pRoMiSeUtil.ReplaceSuitableStringForSQL(voucherSerialNo) & "' AND " & _
                " NOT (TransactionID = " & transID & " AND ComputerID = " & transComID & _
                    " AND OrderDetailID = " & orderID & ") "
        dtTmp = dbUtil.List(strSQL, objCnn)
        ' Only whether any row exists matters; UNION's removal of duplicate rows does not change
        ' the outcome.
        If dtTmp.Rows.Count = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

#End Region
#End Region

#Region "Production Program"
    Public Shared Function ProductionProgram_GetProductAddAmountButton(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                                       ByVal shopID As Integer, ByVal productID As Integer) As DataTable
        Dim strSQL As String
        Dim dtTmp As DataTable
        Try
            ' ProductLevelID is matched against shopID, and rows are ordered by ProductAmount so
            ' buttons come back smallest amount first.
            strSQL = "Select *  From FrontProductionProductAmountButton Where ProductLevelID = " & shopID & " AND ProductID = " & productID & _
                        " Order By ProductAmount "
            dtTmp = dbUtil.List(strSQL, objCnn)
        Catch ex As Exception
            dtTmp = New DataTable()
        End Try
        Return dtTmp
    End Function

    Public Shared Function GetAllUnProcessFromOrderProcessDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                            ByVal shopID As Integer, ByVal orderDate As String, ByVal tableID As Integer, _
                                                            ByVal notFromTransID As Integer, ByVal notFromTransComID As Integer) As DataTable
        Dim strSQL As String
        ' orderDate is concatenated without quotes, so the caller must pass it already formatted
        ' as an SQL literal. The constant AlreadyProcess column gives callers a field to mark in
        ' the returned table. Rows with a zero TransactionID or ComputerID, and the caller's own
        ' transaction, are left out. The ordering puts the earliest submitted rows first, with
        ' ties broken by the ids.
        strSQL = "Select op.TransactionID, op.ComputerID, op.OrderDetailID, op.SubmitOrderDateTime, op.ProcessStatus, 0 as AlreadyProcess " & _
                        " From OrderProcessDetailFront op Where ProductLevelID = " & shopID & " AND OrderDate = " & orderDate & _
                        " AND TableID = " & tableID & " AND  ProcessStatus = " & 0 & _
                    " AND (TransactionID <> 0 AND ComputerID <> 0) AND  NOT (TransactionID = " & notFromTransID & _
                                    " AND ComputerID = " & notFromTransComID & ") " & _
                    " Order By SubmitOrderDateTime, ComputerID, TransactionID, OrderDetailID "
        Return dbUtil.List(strSQL, objCnn)
    End Function
#End Region

End Class

Friend Class POSPackageMySQL

#Region "Information"
    Public Shared Function GetProductNameInPackage(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                   ByVal productID As String, ByVal saleDate As String) As DataTable
        Dim strSQL As String
        ' saleDate is also pasted unquoted and must already be an SQL literal. Only sale mode 1
        ' components of groups with no EndDate, non-deleted products and main prices valid on
        ' saleDate are returned. ProductAmount is the component's MaterialAmount. A product with
        ' two main prices covering the date appears twice.
        strSQL = "Select p.ProductID, p.ProductCode, ProductName, VATType, pc.MaterialAmount as ProductAmount, p.DurationTime, " & _
                            " p.ProductSet, pp.ProductPrice, p.PrinterID " & _
                    "From Products p, PComponentGroup pcg, ProductComponent pc, ProductPrice pp " & _
                    "Where pcg.ProductID = " & productID & " AND pcg.PGroupID = pc.PGroupID AND  pcg.SaleMode = " & 1 & _
                            " AND pcg.SaleMode = pc.SaleMode AND  pp.FromDate <= " & saleDate & " AND pp.ToDate >= " & saleDate & _
                            " AND  pcg.EndDate IS null" & _
                            " AND pc.MaterialID = p.ProductID AND pp.ProductID = p.ProductID AND  pp.MainPrice = 1 AND p.Deleted = 0 " & _
                    "Order by pc.PComponentID "
        Return dbUtil.List(strSQL, objCnn)
    End Function

    Public Shared Function SetPackageUpdateDateFromDeleteProductInPackage(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, _
                                                                          ByVal transID As Integer, ByVal comID As Integer, _
                                                                          ByVal orderDetailID() As Integer) As Integer
        Dim i As Integer
        Dim strOrderDetailIDList As String = ""
        For i = 0 To orderDetailID.Length - 1
            strOrderDetailIDList &= orderDetailID(i) & ", "
        Next
        ' The trailing ", " is dropped, so {4, 9} becomes "4, 9, " and then "(4, 9)". The array
        ' must hold at least one id, because with none Mid receives length -2 and raises an
        ' exception.
        strOrderDetailIDList = "(" & Mid(strOrderDetailIDList, 1, Len(strOrderDetailIDList) - 2) & ")"
        Dim strSQL As String
        strSQL = "Select PackageID, ProductLevelID From PackageHistory Where TransactionID = " & transID & _
                            " AND ComputerID = " & comID & " AND  OrderDetailID IN " & strOrderDetailIDList
        Dim dtTmp As DataTable = dbUtil.List(strSQL, objCnn, objTrans)
        ' Each history row found stamps its package in PackageDetail, never the temp table, so a
        ' package linked to several of the ids is stamped once per row.
        For i = 0 To dtTmp.Rows.Count - 1
            Call POSPackageMySQL.SetPackageUpdateDate(dbUtil, objCnn, objTrans, dtTmp.Rows(i)("PackageID"), dtTmp.Rows(i)("ProductLevelID"), False)
        Next
    End Function
    Public Shared Function SetPackageUpdateDate(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                ByVal objTrans As MySqlTransaction, _
                                                ByVal packageID As Integer, ByVal productLevelID As Integer, _
                                                ByVal isTempTable As Boolean) As Integer
        Dim strSQL As String
        Dim tableName As String
        ' The table names carry surrounding spaces so that concatenation with "Update" and "Set"
        ' still forms valid SQL.
        If isTempTable = True Then
            tableName = " PackageDetailTemp "
        Else
            tableName = " PackageDetail "
        End If
        strSQL = "Update " & tableName & "Set UpdateDate = " & pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(Now) & _
                    "Where PackageID = " & packageID & " AND ProductLevelID = " & productLevelID
        dbUtil.sqlExecute(strSQL, objCnn, objTrans)
    End Function
    Public Shared Function ReSetStatusOfProductInPackageHistory(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, _
                                                                ByVal transID As Integer, ByVal comID As Integer, _
                                                                ByVal orderID As Integer) As Integer
        Dim strSQL As String
        ' The history entry is detached from the order line by zeroing its status and transaction
        ' keys rather than deleting it. The same change is applied to the temp table within the
        ' same transaction.
        strSQL = " Update PackageHistory " & _
                                    " Set PackageStatus = 0" & _
                                        ", TransactionID = 0, ComputerID = 0, OrderDetailID = 0 " & _
                                    " Where TransactionID = " & transID & " AND  " & _
                                        " ComputerID = " & comID & " AND OrderDetailID = " & orderID
        dbUtil.sqlExecute(strSQL, objCnn, objTrans)

        strSQL = " Update PackageHistoryTemp " & _
                                    " Set PackageStatus = 0" & _
                                        ", TransactionID = 0, ComputerID = 0, OrderDetailID = 0 " & _
                                    " Where TransactionID = " & transID & " AND  " & _
                                        " ComputerID = " & comID & " AND OrderDetailID = " & orderID
        dbUtil.sqlExecute(strSQL, objCnn, objTrans)
    End Function
    Public Shared Function DeletePackageDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, _
                                               ByVal transID As Integer, ByVal comID As Integer, ByVal orderID As Integer, _
                                               ByVal transSaleDate As DateTime, ByVal bolSetStaffInQueue As Boolean, _
                                               ByVal rangeInHour As Integer, ByVal minuteInRange As Integer, _
                                               ByVal delStaffID As Integer, ByVal updateDate As String) As Integer
        Dim strSQL As String
        Dim dt As DataTable
        Dim packageID As Integer
        Dim productLevelID As Integer
        Dim whereTable As String
        ' The temp table is searched first and only the first row is used. whereTable then holds
        ' "Temp " or " ", which is appended to both PackageDetail and PackageHistory, for example
        ' "PackageDetailTemp Where".
        strSQL = "Select PackageID, ProductLevelID From PackageDetailTemp Where TransactionID = " & transID & " AND ComputerID = " & comID & " AND  OrderDetailID = " & orderID
        dt = dbUtil.List(strSQL, objCnn, objTrans)
        If dt.Rows.Count > 0 Then
            packageID = dt.Rows(0)("PackageID")
            productLevelID = dt.Rows(0)("ProductLevelID")
            whereTable = "Temp "
        Else
            strSQL = "Select PackageID, ProductLevelID From PackageDetail Where TransactionID = " & transID & " AND ComputerID = " & comID & " AND  OrderDetailID = " & orderID
            dt = dbUtil.List(strSQL, objCnn, objTrans)
            If dt.Rows.Count > 0 Then
                packageID = dt.Rows(0)("PackageID")
                productLevelID = dt.Rows(0)("ProductLevelID")
                whereTable = " "
            Else
                ' If neither table links the order line to a package, nothing is deleted.
                Exit Function
            End If
        End If

        ' The whole package at this product level is removed, not just the row for orderID.
        strSQL = "Delete From PackageDetail" & whereTable & "Where PackageID = " & packageID & _
                                    " AND ProductLevelID = " & productLevelID
        dbUtil.sqlExecute(strSQL, objCnn, objTrans)

        ' This collects every order line of the transaction recorded for the package, including
        ' orderID itself, so all lines of the package are deleted below.
        strSQL = "Select OrderDetailID From PackageHistory" & whereTable & "Where PackageID = " & packageID & _
                            " AND ProductLevelID = " & productLevelID & " AND   TransactionID = " & transID & _
                            " AND ComputerID = " & comID
        dt = dbUtil.List(strSQL, objCnn, objTrans)
        Dim strOrderDetailList As String = ""
        Dim j As Integer
        For j = 0 To dt.Rows.Count - 1
            strOrderDetailList &= dt.Rows(j)("OrderDetailID") & ", "
        Next
        If strOrderDetailList <> "" Then
            strOrderDetailList = "(" & Mid(strOrderDetailList, 1, Len(strOrderDetailList) - 2) & ")"
            strSQL = "Select OrderDetailID, ProductSetType From OrderDetailFront " & _
                                "Where TransactionID = " & transID & " AND ComputerID = " & comID & " AND OrderDetailID IN " & strOrderDetailList
            dt = dbUtil.List(strSQL, objCnn, objTrans)
            For j = 0 To dt.Rows.Count - 1
                ' Lines with ProductSetType -2 first go through DeleteProductInProductSet, which
                ' receives the shop's checker setting, shop id and staff details. The line itself
                ' is removed afterwards.
                If dt.Rows(j)("ProductSetType") = -2 Then
                    Call Global.POSManageOrderModule.POSOrderMySQL.DeleteProductInProductSet(dbUtil, objCnn, objTrans, dt.Rows(j)("OrderDetailID"), transID, comID, transSaleDate, bolSetStaffInQueue, rangeInHour, minuteInRange, POSShopProperty("HasCheckerSystem"), POSShopID, delStaffID, updateDate)
                End If
                Call Global.POSManageOrderModule.POSOrderMySQL.DeleteOrderDetail(dbUtil, objCnn, objTrans, dt.Rows(j)("OrderDetailID"), transID, comID)
            Next
        End If

        ' History is deleted last because it is the source of the order-line list above; removing
        ' it earlier would leave those lines in place.
        strSQL = "Delete From PackageHistory" & whereTable & "Where PackageID = " & packageID & _
                    " AND ProductLevelID = " & productLevelID
        dbUtil.sqlExecute(strSQL, objCnn, objTrans)
    End Function
#End Region
End Class
