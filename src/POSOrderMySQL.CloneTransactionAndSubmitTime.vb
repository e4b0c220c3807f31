Imports POSMySQL.POSControl
Imports MySql.Data.MySqlClient
Imports POSTypeClass.POSTypeClass
Imports pRoMiSeUtil.pRoMiSeUtil
Partial Friend Class POSOrderMySQL
    ''' <summary>
    ''' Copies one transaction, read from the main tables by fromTransID and fromTransComID, under
    ''' the key toTransID and toTransComID. It copies the header, the order lines and each table
    ''' keyed to them. cloneToTempTable picks the target set: False writes to the main tables and
    ''' True to the Front tables. The source is always the main set. Every statement is run with the
    ''' same objCnn and objTrans, so the caller must supply a transaction that was opened on that
    ''' connection.
    ''' </summary>
    Public Shared Function CloneTransactionDataToNewTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal fromTransID As Integer, _
                                                        ByVal fromTransComID As Integer, ByVal toTransID As Integer, ByVal toTransComID As Integer, ByVal toSaleDate As String, ByVal transStatusID As Integer, ByVal toSessionID As Integer, _
                                                        ByVal toSessionComputerID As Integer, ByVal orderStatusID As Integer, ByVal cloneStaffID As Integer, ByVal transactionNote As String, ByVal cloneDateTime As String, ByVal cloneToTempTable As Boolean) As Integer
        Dim sqlStr As String
        Dim tableName As String

        'clone to temp table=================================================================================================================================================================================
        If cloneToTempTable = False Then
            tableName = "OrderTransaction"
        Else
            tableName = "OrderTransactionFront"
        End If

        ' The header keeps most source values, but PaidTime, CloseTime and UpdateDate become
        ' cloneDateTime, and PaidStaffID becomes cloneStaffID. ReceiptYear, ReceiptMonth and
        ' ReceiptID are reset to 0, and the void fields are cleared to 0, '' and NULL.
        ' cloneDateTime and toSaleDate are inserted without quotes, so they must already be SQL
        ' literals or expressions. Only transactionNote is escaped and quoted. If no source header
        ' matches, this statement inserts no row.
        sqlStr = "Insert INTO " + tableName + "(TransactionID, ComputerID, OpenTime, OpenStaffID, PaidTime, PaidStaffID, CloseTime, CommStaffID, " + _
            " OtherPercentDiscount, OtherAmountDiscount, TransactionStatusID, TransactionName, Deleted, NoCustomer, DocType, ReceiptYear, ReceiptMonth, " + _
            " ReceiptID, SaleDate, ShopID, StockInvID, TransactionVAT, TransactionExcludeVAT, ServiceCharge, ServiceChargeVAT, " + _
            " TransactionVATAble, VATPercent, ServiceChargePercent, IsCalculateServiceCharge, SessionID, CloseComputerID, VoidStaffID, " + _
            " VoidReason, VoidTime, MemberDiscountID, MemberPriceDiscountID, StaffDiscountID, CouponDiscountID, CouponDiscountTypeID, " + _
            " MemberPriceGroupID, StaffPriceGroupID, CalculateProductFromMainPrice, HasOrder, NoPrintBillDetail, TransactionNote, " + _
            " CurrentAccessComputer, UpdateDate, AlreadyCalculateStock, TableID, IsSplitTransaction)" + _
            " Select " + CStr(toTransID) + ", " + CStr(toTransComID) + ", OpenTime, OpenStaffID, " + cloneDateTime + ", " + CStr(cloneStaffID) + ", " + _
            cloneDateTime + ", CommStaffID, " + _
            " OtherPercentDiscount, OtherAmountDiscount, " + CStr(transStatusID) + ", TransactionName, Deleted, NoCustomer, DocType, 0, 0, 0, " + _
            toSaleDate + ", ShopID, StockInvID, TransactionVAT, TransactionExcludeVAT, ServiceCharge, ServiceChargeVAT, " + _
            " TransactionVATAble, VATPercent, ServiceChargePercent, IsCalculateServiceCharge, " + _
            CStr(toSessionID) + ", " + CStr(toSessionComputerID) + ", 0, '', NULL, MemberDiscountID, " + _
            "MemberPriceDiscountID, StaffDiscountID, CouponDiscountID, CouponDiscountTypeID, " + _
            " MemberPriceGroupID, StaffPriceGroupID, CalculateProductFromMainPrice, HasOrder, NoPrintBillDetail, '" + _
            ReplaceSuitableStringForSQL(transactionNote) + "', " + _
            " CurrentAccessComputer, " + cloneDateTime + ", AlreadyCalculateStock, TableID, IsSplitTransaction" + _
            " From OrderTransaction Where TransactionID = " + CStr(fromTransID) + " AND ComputerID = " + CStr(fromTransComID)
        Call dbUtil.sqlExecute(sqlStr, objCnn, objTrans)

        If cloneToTempTable = False Then
            tableName = "OrderDetail"
        Else
            tableName = "OrderDetailFront"
        End If

        ' OrderDetailID is copied unchanged, so rows copied below that are keyed by OrderDetailID
        ' still point at the right cloned lines. Every cloned line gets the same orderStatusID,
        ' whatever status it had before.
        sqlStr = "Insert INTO " + tableName + "(TransactionID, ComputerID, OrderDetailID, ProductID, ProductSetType, OrderStatusID, Amount, Price, " + _
                " RetailPrice, MinimumPrice, Comment, OtherFoodName, OtherProductGroupID, DiscountAllow, LastTransactionID, LastComputerID, " + _
                " Deleted, PrinterID, PromotionPriceID, PromotionNPriceID, OrderStaffID, OrderComputerID, OrderTableID, VoidStaffID, VATType, " + _
                " PrintGroup, NoPrintBill, NoRePrintOrder, StaffID, SubRoomID, StartTime, DurationTime, HasServiceCharge, PrintStatus, " + _
                " ProcessID, SubmitOrderDateTime)" + _
                " Select " + CStr(toTransID) + ", " + CStr(toTransComID) + ", OrderDetailID, ProductID, ProductSetType, " + CStr(orderStatusID) + ", Amount, Price, " + _
                " RetailPrice, MinimumPrice, Comment, OtherFoodName, OtherProductGroupID, DiscountAllow, LastTransactionID, LastComputerID, " + _
                " Deleted, PrinterID, PromotionPriceID, PromotionNPriceID, OrderStaffID, OrderComputerID, OrderTableID, VoidStaffID, VATType, " + _
                " PrintGroup, NoPrintBill, NoRePrintOrder, StaffID, SubRoomID, StartTime, DurationTime, HasServiceCharge, PrintStatus, " + _
                " ProcessID, SubmitOrderDateTime From OrderDetail Where TransactionID = " + CStr(fromTransID) + " AND ComputerID = " + CStr(fromTransComID)
        Call dbUtil.sqlExecute(sqlStr, objCnn, objTrans)

        If cloneToTempTable = False Then
            tableName = "PayByVoucher"
        Else
            tableName = "PayByVoucherFront"
        End If

        ' Voucher payments are copied as they are, with OriginalAmount, UsedAmount and IsSale
        ' kept.
        sqlStr = "Insert INTO " + tableName + "(TransactionID, ComputerID, VoucherID, VoucherTypeID, VoucherComputerID, OriginalAmount, " + _
                " UsedAmount, IsSale, PriceGroupID, TypeID)" + _
                " Select " + CStr(toTransID) + ", " + CStr(toTransComID) + ", VoucherID, VoucherTypeID, VoucherComputerID, OriginalAmount, " + _
                " UsedAmount, IsSale, PriceGroupID, TypeID From PayByVoucher Where TransactionID = " + CStr(fromTransID) + " AND ComputerID = " + CStr(fromTransComID)
        Call dbUtil.sqlExecute(sqlStr, objCnn, objTrans)

        ' The Front target has a different name from the main one. The source is
        ' OrderSpaProductSetLinkDetail in both cases.
        If cloneToTempTable = False Then
            tableName = "OrderSpaProductSetLinkDetail"
        Else
            tableName = "OrderProductSetLinkDetailFront"
        End If

        sqlStr = "Insert INTO " + tableName + "(TransactionID, ComputerID, OrderDetailID, " + _
                " ProductID, OrderLinkID, CommissionPrice, CommissionPriceVAT, PGroupID, SetGroupNo)" + _
                " Select " + CStr(toTransID) + ", " + CStr(toTransComID) + ", OrderDetailID, " + _
                " ProductID, OrderLinkID, CommissionPrice, CommissionPriceVAT, PGroupID, SetGroupNo From OrderSpaProductSetLinkDetail Where TransactionID = " + CStr(fromTransID) + " AND ComputerID = " + CStr(fromTransComID)
        Call dbUtil.sqlExecute(sqlStr, objCnn, objTrans)

        ' Book records keep their OrderBookNo, OrderNumber, OrderMonth and OrderYear, so the clone
        ' carries the same book numbers as the source.
        If cloneToTempTable = False Then
            tableName = "OrderBookRecord"
        Else
            tableName = "OrderBookRecordFront"
        End If

        sqlStr = "Insert INTO " + tableName + "(TransactionID, ComputerID, OrderDetailID, " + _
                " OrderBookNo, OrderNumber, OrderMonth, OrderYear)" + _
                " Select " + CStr(toTransID) + ", " + CStr(toTransComID) + ", OrderDetailID, " + _
                " OrderBookNo, OrderNumber, OrderMonth, OrderYear From OrderBookRecord Where TransactionID = " + CStr(fromTransID) + " AND ComputerID = " + CStr(fromTransComID)
        Call dbUtil.sqlExecute(sqlStr, objCnn, objTrans)

        ' The two comment-detail tables are copied only into the main tables. A clone to the Front
        ' tables leaves them out.
        If cloneToTempTable = False Then
            sqlStr = "Insert INTO OrderCommentDetail(TransactionID, ComputerID, OrderDetailID, " + _
                    " CommentID, CommentCode, Amount)" + _
                    " Select " + CStr(toTransID) + ", " + CStr(toTransComID) + ", OrderDetailID, " + _
                    " CommentID, CommentCode, Amount From OrderCommentDetail Where TransactionID = " + CStr(fromTransID) + " AND ComputerID = " + CStr(fromTransComID)
            Call dbUtil.sqlExecute(sqlStr, objCnn, objTrans)

            sqlStr = "Insert INTO OrderCommentWithPriceDetail(TransactionID, ComputerID, OrderDetailID, " + _
                " ProductID, ProductSetType, OrderLinkID)" + _
                " Select " + CStr(toTransID) + ", " + CStr(toTransComID) + ", OrderDetailID, " + _
                " ProductID, ProductSetType, OrderLinkID From OrderCommentWithPriceDetail Where TransactionID = " + CStr(fromTransID) + " AND ComputerID = " + CStr(fromTransComID)
            Call dbUtil.sqlExecute(sqlStr, objCnn, objTrans)
        End If

        ' Staff rows per order line keep their StartTime and DurationTime.
        If cloneToTempTable = False Then
            tableName = "OrderStaffDetail"
        Else
            tableName = "OrderStaffDetailFront"
        End If

        sqlStr = "Insert INTO " + tableName + "(TransactionID, ComputerID, OrderDetailID, " + _
                " StaffID, StartTime, DurationTime)" + _
                " Select " + CStr(toTransID) + ", " + CStr(toTransComID) + ", OrderDetailID, " + _
                " StaffID, StartTime, DurationTime From OrderStaffDetail Where TransactionID = " + CStr(fromTransID) + " AND ComputerID = " + CStr(fromTransComID)
        Call dbUtil.sqlExecute(sqlStr, objCnn, objTrans)

    End Function
    ''' <summary>
    ''' Writes both customer counts on the Front header in one statement. No transaction object is
    ''' passed, and the result of sqlExecute is returned as is.
    ''' </summary>
    Public Shared Function UpdateNumberOfCustomerInOrderTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, _
                                                    ByVal transComID As Integer, ByVal noCustomer As Integer, ByVal noCustomerWhenOpen As Integer) As Integer
        Dim sqlStr As String
        sqlStr = "Update OrderTransactionFront Set NoCustomer = " + CStr(noCustomer) + ", NoCustomerWhenOpen = " + CStr(noCustomerWhenOpen) + _
            " Where TransactionID = " + CStr(transID) + " AND ComputerID = " + CStr(transComID)
        Return dbUtil.sqlExecute(sqlStr, objCnn)

    End Function
    ''' <summary>
    ''' Returns True when the Front transaction has at least one line with a negative Amount in the
    ''' main serve area that matches the given product IDs or free-text names. groupOfProductID goes
    ''' into IN (...) as given, so it must be a comma list of numbers or an empty string.
    ''' </summary>
    Public Shared Function HasReturnOrderInGroupOfProduct(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, _
                                                     ByVal transComID As Integer, ByVal groupOfProductID As String, ByVal groupOfOtherProductName() As String) As Boolean
        Dim dt As DataTable
        Dim strOtherProduct As String = ""
        Dim lastLoop As Integer
        Dim loopInt As Integer
        Dim sqlStr As String

        ' Quotes and escapes each name, then joins them. For example, {"Tea", "Cake"} builds
        ' "'Tea', 'Cake', " and the Mid call cuts the trailing ", " to give "'Tea', 'Cake'". An
        ' empty array leaves strOtherProduct as "".
        If groupOfOtherProductName.Length > 0 Then
            For loopInt = 0 To groupOfOtherProductName.Length - 1
                strOtherProduct = strOtherProduct + "'" + ReplaceSuitableStringForSQL(groupOfOtherProductName(loopInt)) + "', "
            Next
            strOtherProduct = Mid(strOtherProduct, 1, Len(strOtherProduct) - 2)
        End If

        ' A negative Amount marks a return line. Only lines whose SubRoomID equals
        ' ServeAreaID.MainArea are considered.
        sqlStr = "Select ProductID, OtherFoodName From OrderDetailFront Where TransactionID = " + CStr(transID) + " AND ComputerID = " + CStr(transComID) + " AND Amount < 0 AND " + _
            " SubRoomID = " + CStr(ServeAreaID.MainArea) + " "

        ' When both filters are given, they are joined with OR, so a line matching either list
        ' counts. When neither is given, the method returns False without running a query.
        If groupOfProductID <> "" And strOtherProduct <> "" Then
            sqlStr = sqlStr + " AND ((ProductID IN (" + groupOfProductID + ")) OR (OtherFoodName IN (" + strOtherProduct + "))) "
        ElseIf groupOfProductID <> "" Then
            sqlStr = sqlStr + " AND ProductID IN (" + groupOfProductID + ") "
        ElseIf strOtherProduct <> "" Then
            sqlStr = sqlStr + " AND OtherFoodName IN (" + strOtherProduct + ") "
        Else
            Return False
        End If

        dt = dbUtil.List(sqlStr, objCnn)
        If dt.Rows.Count = 0 Then
            Return False
        Else
            Return True
        End If

    End Function
    ''' <summary>
    ''' Returns each distinct submit time of the transaction in ascending order. Lines with no
    ''' submit time are skipped, as are lines in the Void or Payed status.
    ''' </summary>
    Public Shared Function ListSubmitOrderDateTime(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, _
                                                    ByVal transComID As Integer, ByVal fromTempTable As Boolean) As DataTable
        Dim sqlStr As String
        Dim tableName As String

        If fromTempTable = True Then
            ' The trailing space matters here, because "Where" is appended with no leading space.
            ' Without it the SQL would read "OrderDetailFrontWhere".
            tableName = "OrderDetailFront "
        Else
            tableName = "OrderDetail "
        End If

        sqlStr = "Select Distinct SubmitOrderDateTime From " + tableName + "Where TransactionID = " + CStr(transID) + " AND ComputerID = " + _
            CStr(transComID) + " AND NOT (SubmitOrderDateTime IS NULL) AND " + _
            " OrderStatusID NOT IN (" + CStr(Order_Status.Void) + ", " + CStr(Order_Status.Payed) + ") " + _
            " Order By SubmitOrderDateTime "

        Return dbUtil.List(sqlStr, objCnn)
    End Function
    ''' <summary>
    ''' Returns the lines submitted at submitDateTime, catalogue products and free-text lines
    ''' together, ordered by OrderDetailID. submitDateTime is inserted unquoted and must be a ready
    ''' SQL literal.
    ''' </summary>
    Public Shared Function GetOrderBySubmitDateTime(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, _
                                                    ByVal transComID As Integer, ByVal submitDateTime As String, ByVal isFromTempTable As Boolean, _
                                                    ByVal langIDForProductName As Integer, ByVal dtOrderDetailField As DataTable) As DataTable
        Dim sqlStr As String
        Dim tableName As String
        Dim dt As DataTable
        Dim fieldStr As String
        Dim productNameField As String

        ' Both branches yield an OrderGroupID column, using 0 when dtOrderDetailField has no such
        ' field, so the two SELECTs below keep the same column count.
        If HasFieldInDataTable(dtOrderDetailField, "OrderGroupID") Then
            fieldStr = ", od.OrderGroupID, od.StaffID "
        Else
            fieldStr = ", 0 as OrderGroupID, od.StaffID "
        End If

        ' Language 0 reads p.ProductName. Any other number builds a column name, so 2 reads
        ' p.ProductName2, and an empty or NULL value falls back to p.ProductName.
        Select Case langIDForProductName
            Case 0
                productNameField = "p.ProductName"
            Case Else
                productNameField = "p.ProductName" + CStr(langIDForProductName)
                productNameField = "If ((" + productNameField + " = '' OR " + productNameField + " IS NULL), p.ProductName, " + productNameField + ") "
        End Select

        If isFromTempTable = True Then
            tableName = "OrderDetailFront "
        Else
            tableName = "OrderDetail "
        End If

        ' The first SELECT joins Products and SaleMode and skips ProductSetType 14 and 16. The
        ' second reads free-text lines (ProductID = 0) with no SaleMode join, filling
        ' PositionPrefix with 0 and PrefixText with ''. UNION takes its column names from the
        ' first SELECT, so OtherFoodName comes back under ProductName. The final Order By sorts
        ' the combined rows.
        sqlStr = "Select od.OrderDetailID, p.ProductCode, " + productNameField + " as ProductName, od.Amount, od.ProductSetType, " + _
            " od.SubmitOrderDateTime, od.OrderStatusID, s.PositionPrefix, s.PrefixText " + fieldStr + _
            "From " + tableName + " od, Products p, SaleMode s " + _
            "Where od.TransactionID = " + CStr(transID) + " AND od.ComputerID = " + CStr(transComID) + " AND SubmitOrderDateTime = " + submitDateTime + " AND " + _
            " od.ProductID = p.ProductID AND od.ProductID <> 0 AND od.ProductSetType NOT IN (14,16) AND " + _
            " s.SaleModeID = od.SaleMode " + _
            " UNION " + _
            "Select od.OrderDetailID, '' as ProductCode, od.OtherFoodName, od.Amount, od.ProductSetType, SubmitOrderDateTime, od.OrderStatusID, " + _
            " 0 as PositionPrefix, '' as PrefixText " + fieldStr + _
            "From " + tableName + " od Where od.TransactionID = " + CStr(transID) + " AND od.ComputerID = " + CStr(transComID) + " AND SubmitOrderDateTime = " + submitDateTime + " AND " + _
            " od.ProductID = 0 " + _
            " Order By OrderDetailID "

        dt = dbUtil.List(sqlStr, objCnn)
        ' The same dt is returned afterwards, so whatever SetProductNameBySaleMode does with the
        ' ProductName and PrefixText columns shows up in the result.
        SetProductNameBySaleMode(dt, "ProductName", "PrefixText")
        Return dt
    End Function
    ''' <summary>
    ''' Totals Amount per ProductID, ProductSetType and SaleMode over Front lines with PrintStatus 0
    ''' or 1. Free-text lines are left out. For example, two lines of product 12 in the same mode
    ''' with amounts 2 and -1 give one row with TotalAmount 1.
    ''' </summary>
    Public Shared Function GetProductForCheckOutOfStockProductBeforeSubmitOrder(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As DataTable
        Dim sqlStr As String

        sqlStr = "Select ProductID, ProductSetType, SaleMode, Sum(Amount) as TotalAmount From OrderDetailFront Where TransactionID = " + CStr(transID) + " AND ComputerID = " + CStr(transComID) + " AND " + _
            " ProductID <> 0 AND PrintStatus IN (0,1) Group By ProductID, ProductSetType, SaleMode "

        Return dbUtil.List(sqlStr, objCnn)
    End Function
End Class
