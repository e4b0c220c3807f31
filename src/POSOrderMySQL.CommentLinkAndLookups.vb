' Shared helpers on POSOrderMySQL that read and write order lines, comment links, printer lists
' and product lookups for a point-of-sale transaction stored in MySQL. Each order-side row is
' keyed by TransactionID plus ComputerID, and most by OrderDetailID as well, so every statement
' filters on all of them. Write methods take the caller's connection and MySqlTransaction and pass
' both to dbUtil.sqlExecute, so their changes commit or roll back together with the caller's other
' steps. Reads go through dbUtil.List on the connection alone. Several methods accept
' comma-separated ID strings that are placed inside SQL IN (...) clauses, the same format that
' GetListOfOrderDetailID returns. Comment links in OrderCommentLinkFront tie a comment's own order
' line (OrderDetailID) to the line it annotates (CommentForOrderID), and the transaction-level
' variants use CommentForOrderID 0.
Imports MySql.Data.MySqlClient
Imports pRoMiSeUtil.pRoMiSeUtil

Partial Friend Class POSOrderMySQL

    ''' <summary>
    ''' Sets both commission columns on every product-set link row of one order line and returns
    ''' whatever dbUtil.sqlExecute returns for the update.
    ''' </summary>
    Public Shared Function UpdateCommissionInProductSetLink(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal orderID As Integer, ByVal transID As Integer, ByVal transComID As Integer, ByVal newCommissionPrice As Decimal, ByVal newCommissionPriceVAT As Decimal) As Integer

        ' All three keys must match, so a row with the same OrderDetailID under another
        ' transaction or computer is left unchanged.
        Dim sqlTemp As String = "Update OrderProductSetLinkDetailFront Set CommissionPrice = " & newCommissionPrice & _
                   ", CommissionPriceVAT = " & newCommissionPriceVAT & " Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND  OrderDetailID = " & orderID & " "
        Return dbUtil.sqlExecute(sqlTemp, objCnn, objTrans)

    End Function

    ''' <summary>
    ''' Removes every OrderBookRecordFront row for one order line within the caller's transaction.
    ''' </summary>
    Public Shared Function DeleteBookOrderRecordForFlexProduct(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, _
                                               ByVal objCnn As MySqlConnection, _
                                               ByVal objTrans As MySqlTransaction, _
                                               ByVal transID As Integer, _
                                               ByVal transComID As Integer, _
                                               ByVal flexOrderDetailID As Integer) As Integer

        ' The filter uses the same three-part key as the other order-line statements.
        Dim sql As String = "Delete From OrderBookRecordFront " & _
                   "Where TransactionID = " & transID & _
                   " AND ComputerID = " & transComID & _
                   " AND  OrderDetailID = " & flexOrderDetailID & " "
        dbUtil.sqlExecute(sql, objCnn, objTrans)
    End Function

    ''' <summary>
    ''' Returns the OrderDetailIDs of a transaction whose status is in orderStatusID, optionally
    ''' narrowed to groupOfOrderID, as one comma-separated string ready to drop into another IN
    ''' (...) clause.
    ''' </summary>
    Public Shared Function GetListOfOrderDetailID(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, _
                                        ByVal objCnn As MySqlConnection, _
                                        ByVal transID As Integer, _
                                        ByVal transComID As Integer, _
                                        ByVal groupOfOrderID As String, _
                                        ByVal orderStatusID As String) As String

        ' orderStatusID is placed inside IN (...) as given, so it must be a non-empty
        ' comma-separated list of numbers.
        Dim sql As String = "Select OrderDetailID From OrderDetailFront Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND OrderStatusID IN (" & orderStatusID & ") "
        ' An empty groupOfOrderID means no narrowing at all, not an empty set, so the result can
        ' cover every line with a matching status.
        If groupOfOrderID <> "" Then
            sql = sql & " AND OrderDetailID IN (" & groupOfOrderID & ") "
        End If
        Dim orderDetail As DataTable = dbUtil.List(sql, objCnn)
        Dim groupOfOrderIDTemp As String = ""
        ' Each ID is followed by ", ". For rows 5 and 7 the loop builds "5, 7, ".
        For i As Integer = 0 To orderDetail.Rows.Count - 1
            groupOfOrderIDTemp = groupOfOrderIDTemp & (orderDetail.Rows(i)("OrderDetailID") & ", ")
        Next
        ' Without this guard, Mid would receive a length of -2 for an empty string and throw.
        If groupOfOrderIDTemp = "" Then
            Return ""
        End If
        ' Drops the trailing ", " (the last 2 characters), turning "5, 7, " into "5, 7".
        Return Mid(groupOfOrderIDTemp, 1, Len(groupOfOrderIDTemp) - 2)

    End Function


    ''' <summary>
    ''' Overwrites the comment on one order line. The text goes through ReplaceSuitableStringForSQL
    ''' before it is wrapped in single quotes.
    ''' </summary>
    Public Shared Function UpdateOrderComment(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal orderID As Integer, ByVal transID As Integer, ByVal transComID As Integer, ByVal orderComment As String) As Integer

        Dim sqlTemp As String = "Update OrderDetailFront Set Comment = '" & ReplaceSuitableStringForSQL(orderComment) & "' Where OrderDetailID = " & orderID & " AND TransactionID = " & transID & " AND ComputerID = " & transComID
        Return dbUtil.sqlExecute(sqlTemp, objCnn, objTrans)

    End Function

    ''' <summary>
    ''' Lists each printer linked through CheckerAccessPrinter to any computer whose ComputerAccess
    ''' row has ProductLevelID equal to shopID. Distinct collapses a printer shared by several such
    ''' computers into one row.
    ''' </summary>
    Public Shared Function GetCheckerPrinterIDForShop(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal shopID As Integer) As DataTable
        Dim sql As String = "Select Distinct PrinterID From CheckerAccessPrinter c, ComputerAccess ca Where ca.ComputerID = c.ComputerID AND ca.ProductLevelID = " & shopID
        Return dbUtil.List(sql, objCnn)
    End Function

    ''' <summary>
    ''' Lists the order lines of a transaction that have PrintStatus 2 and an OrderStatusID outside
    ''' 2, 3, 4 and 7. A UNION merges the lines of catalogue products, which take their name from
    ''' Products, with lines whose ProductID is 0, which take their name from OtherFoodName.
    ''' </summary>
    Public Shared Function GetPrintedOrder(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, _
                                           ByVal objCnn As MySqlConnection, _
                                           ByVal transID As Integer, _
                                           ByVal transComID As Integer, _
                                           ByVal groupOfOrderID As String, _
                                           ByVal langIDForProductName As Integer, _
                                           ByVal isTempTable As Boolean, _
                                           ByVal dtOrderDetailField As DataTable) As DataTable


        Dim sql, subSQL As String
        Dim selectOrderGroupIDAndStaffID As String = ""
        ' dtOrderDetailField describes the columns of the order-detail table. When OrderGroupID is
        ' absent, a constant 0 stands in under the same name, so both UNION halves and the callers
        ' still get the same column list.
        If HasFieldInDataTable(dtOrderDetailField, "OrderGroupID") Then
            selectOrderGroupIDAndStaffID = ", od.OrderGroupID, od.StaffID "
        Else
            selectOrderGroupIDAndStaffID = ", 0 as OrderGroupID, od.StaffID "
        End If

        ' Language 0 uses p.ProductName. Language n reads p.ProductName{n}, so 2 reads
        ' p.ProductName2. It falls back to p.ProductName when that column is empty or NULL, but
        ' the numbered column must exist or the query fails.
        Select Case langIDForProductName
            Case 0
                subSQL = "p.ProductName"
            Case Else
                Dim fieldNameTemp As String = "p.ProductName" & langIDForProductName
                subSQL = "If ((" & fieldNameTemp & " = '' OR " & fieldNameTemp & " IS NULL), p.ProductName, " & fieldNameTemp & ") "
        End Select

        Dim tableName As String
        ' Chooses between OrderDetailFront and OrderDetail as the source table. Both halves of the
        ' UNION read the same table.
        If isTempTable = True Then
            tableName = "OrderDetailFront "
        Else
            tableName = "OrderDetail "
        End If

        Dim subSQL1 As String
        ' The same optional OrderDetailID restriction is appended to both halves, so an empty
        ' groupOfOrderID returns every qualifying line of the transaction.
        If groupOfOrderID = "" Then
            subSQL1 = " "
        Else
            subSQL1 = " AND od.OrderDetailID IN (" & groupOfOrderID & ") "
        End If

        ' Only the first half excludes ProductSetType -6, 14 and 15. Lines with ProductID 0 are
        ' kept whatever their ProductSetType. The final Order by sorts the combined UNION result,
        ' not just the second half.
        sql = "Select od.OrderDetailID, " & _
               subSQL & " as ProductName, " & _
               "od.Amount, od.ProductSetType, od.PrinterID, od.SaleMode, " & _
               " s.PositionPrefix, s.PrefixTextPrinting " & selectOrderGroupIDAndStaffID & _
               "From " & tableName & " od, Products p, SaleMode s " & _
               "Where p.ProductID = od.ProductID AND " & _
               "od.OrderStatusID NOT IN (2,3,4,7) AND  " & _
              " od.PrintStatus = 2 AND " & _
              "od.ProductSetType NOT IN (-6,14,15) AND  " & _
               " od.SaleMode = s.SaleModeID AND " & _
               "od.TransactionID = " & transID & _
               " AND od.ComputerID = " & transComID & subSQL1 & _
                " UNION " & _
               "Select od.OrderDetailID, " & _
               "od.OtherFoodName as ProductName, " & _
               "od.Amount, od.ProductSetType, od.PrinterID, od.SaleMode, " & _
                "s.PositionPrefix,  s.PrefixTextPrinting " & selectOrderGroupIDAndStaffID & _
               "From " & tableName & " od, SaleMode s " & _
               "Where od.ProductID = 0 AND " & _
               "od.PrintStatus = 2 AND " & _
               "od.OrderStatusID NOT IN (2,3,4,7) AND  " & _
               " od.SaleMode = s.SaleModeID AND " & _
               "od.TransactionID = " & transID & _
               " AND od.ComputerID = " & transComID & subSQL1 & _
                " Order by OrderDetailID "

        Return dbUtil.List(sql, objCnn)

    End Function

    ''' <summary>
    ''' Turns one order line into an ad-hoc item: ProductID becomes 0 and the name is stored in
    ''' OtherFoodName, so GetPrintedOrder lists it through its second half. The one price argument
    ''' is written to both RetailPrice and Price.
    ''' </summary>
    Public Shared Function UpdateOtherProductDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal orderID As Integer, ByVal transID As Integer, ByVal transComID As Integer, ByVal otherProductName As String, ByVal editAmount As Double, ByVal price As Decimal, ByVal discountAllow As Integer, ByVal productVATType As Integer, ByVal comment As String, ByVal otherProductGroupID As Integer, ByVal printerID As Integer, ByVal printGroup As Integer, ByVal hasServiceCharge As Integer, ByVal printStatus As Integer) As Integer
        ' Both free-text values go through ReplaceSuitableStringForSQL before quoting. The numeric
        ' values are concatenated directly.
        Dim sql As String = "Update OrderDetailFront " & _
                            "Set ProductID = 0" & _
                            ", Amount = " & editAmount & _
                            ", RetailPrice = " & price & _
                            ", Price = " & price & _
                            ", Comment = '" & ReplaceSuitableStringForSQL(comment) & "'" & _
                            ", VATType = " & productVATType & _
                            ", DiscountAllow = " & discountAllow & _
                            ", OtherFoodName = '" & ReplaceSuitableStringForSQL(otherProductName) & "'" & _
                            ", OtherProductGroupID = " & otherProductGroupID & _
                             ", PrinterID = " & printerID & _
                             ", PrintGroup = " & printGroup & _
                             ", HasServiceCharge = " & hasServiceCharge & _
                             ", PrintStatus = " & printStatus & _
                            " Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND OrderDetailID = " & orderID
        Return dbUtil.sqlExecute(sql, objCnn, objTrans)
    End Function

    ''' <summary>
    ''' Updates Amount on the link rows where this order line is the comment itself (matched by
    ''' OrderDetailID), not where it is the annotated line (CommentForOrderID).
    ''' </summary>
    Public Shared Function UpdateAmountInOrderCommentLink(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, _
                                                        ByVal objCnn As MySqlConnection, _
                                                        ByVal objTrans As MySqlTransaction, _
                                                        ByVal transID As Integer, _
                                                        ByVal transComID As Integer, _
                                                        ByVal orderID As Integer, _
                                                        ByVal newAmount As Decimal) As Integer

        Dim sql As String = " Update OrderCommentLinkFront " & _
                           "Set Amount = " & newAmount & _
                           " Where TransactionID = " & transID & _
                           " AND ComputerID = " & transComID & _
                           " AND  OrderDetailID = " & orderID

        Return dbUtil.sqlExecute(sql, objCnn, objTrans)

    End Function


    ''' <summary>
    ''' Inserts one comment link. orderID is the comment's own order line and commentForOrderID is
    ''' the line it belongs to, with 0 read back by the transaction-level getters. Unlike the update
    ''' method, amount is an Integer here.
    ''' </summary>
    Public Shared Function AddNewOrderCommentLink(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, _
                                                   ByVal objCnn As MySqlConnection, _
                                                   ByVal objTrans As MySqlTransaction, _
                                                   ByVal orderID As Integer, _
                                                   ByVal transID As Integer, _
                                                   ByVal transComID As Integer, _
                                                   ByVal productID As Integer, _
                                                   ByVal productCode As String, _
                                                   ByVal amount As Integer, _
                                                   ByVal productSetType As Integer, _
                                                   ByVal shopID As Integer, _
                                                   ByVal commentForOrderID As Integer) As Integer

        ' Only productCode is quoted and passed through ReplaceSuitableStringForSQL. The other
        ' values are numbers concatenated directly.
        Dim sql As String = "Insert INTO OrderCommentLinkFront(TransactionID, ComputerID, OrderDetailID, ProductID, " & _
                                   " ProductCode, Amount, ProductSetType, ShopID, CommentForOrderID) " & _
                                   "Values(" & transID & ", " & _
                                               transComID & ", " & _
                                               orderID & " , " & _
                                               productID & ", '" & _
                                               ReplaceSuitableStringForSQL(productCode) & "', " & _
                                               amount & ", " & _
                                               productSetType & ", " & _
                                              shopID & ", " & _
                                              commentForOrderID & ")"
        Return dbUtil.sqlExecute(sql, objCnn, objTrans)

    End Function
    ''' <summary>
    ''' Duplicates the link rows of one comment line under new keys using INSERT ... SELECT.
    ''' ProductID, ProductCode, ProductSetType and ShopID are copied from the source, while keys,
    ''' Amount and CommentForOrderID come from the arguments.
    ''' </summary>
    Public Shared Function CopyOrderCommentLink(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, _
                                                ByVal objTrans As MySqlTransaction, _
                                              ByVal fromTransID As Integer, _
                                              ByVal fromComID As Integer, _
                                              ByVal fromOrderID As Integer, _
                                              ByVal toTransID As Integer, _
                                              ByVal toComID As Integer, _
                                              ByVal toOrderID As Integer, _
                                              ByVal copyAmount As Decimal, _
                                              ByVal copyCommentForOrderID As Integer) As Integer

        ' No source rows means nothing is inserted. Several source rows produce one copy each, all
        ' carrying the same new OrderDetailID, Amount and CommentForOrderID.
        Dim sql As String = "Insert INTO OrderCommentLinkFront(TransactionID, ComputerID, OrderDetailID, ProductID, " & _
                                    " ProductCode, Amount, ProductSetType, ShopID, CommentForOrderID) " & _
                          "Select " & toTransID & ", " & toComID & ", " & toOrderID & ", ProductID, ProductCode, " & _
                          copyAmount & ", ProductSetType, ShopID, " & copyCommentForOrderID & _
                          " From OrderCommentLinkFront" & _
                          " Where TransactionID = " & fromTransID & _
                          " AND ComputerID = " & fromComID & _
                          " AND  OrderDetailID = " & fromOrderID
        Return dbUtil.sqlExecute(sql, objCnn, objTrans)

    End Function

    ''' <summary>
    ''' Changes only RetailPrice on one order line and leaves Price as it is.
    ''' </summary>
    Public Shared Function UpdateRetailPriceInOrderDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, _
                                                    ByVal objTrans As MySqlTransaction, _
                                                    ByVal orderID As Integer, _
                                                    ByVal transID As Integer, _
                                                    ByVal transComID As Integer, _
                                                    ByVal retailPrice As Decimal) As Integer

        Dim sql As String = "Update OrderDetailFront " & _
                            "Set RetailPrice = " & retailPrice & _
                            " Where OrderDetailID = " & orderID & _
                            " AND TransactionID = " & transID & _
                            " AND ComputerID = " & transComID
        Return dbUtil.sqlExecute(sql, objCnn, objTrans)

    End Function

    ''' <summary>
    ''' Sets the transaction's HasOrder flag to 1 or 0. It calls the two-argument sqlExecute without
    ''' a MySqlTransaction, and returns by assigning the function name.
    ''' </summary>
    Public Shared Function UpdateTransactionHasOrder(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal comID As Integer, ByVal hasOrder As Boolean) As Integer
        Dim sql As String

        sql = "Update OrderTransactionFront "
        If hasOrder = True Then
            sql = sql & "Set HasOrder = 1 "
        Else
            sql = sql & "Set HasOrder = 0 "
        End If

        sql = sql & "Where TransactionID = " & transID & " AND ComputerID = " & comID
        UpdateTransactionHasOrder = dbUtil.sqlExecute(sql, objCnn)

    End Function

    ''' <summary>
    ''' Returns every link column for the comments attached to order line orderLinkID, plus each
    ''' comment line's PrintStatus and OrderStatusID.
    ''' </summary>
    Public Shared Function GetCommentIDForOrderDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, _
                                                    ByVal objCnn As MySqlConnection, _
                                                    ByVal transID As Integer, _
                                                    ByVal transComID As Integer, _
                                                    ByVal orderLinkID As Integer) As DataTable

        ' The inner join on all three keys drops any link row whose comment order line no longer
        ' exists in OrderDetailFront.
        Dim sql As String = "Select oc.*, od.PrintStatus, od.OrderStatusID From OrderCommentLinkFront oc, OrderDetailFront od " & _
                            "Where oc.TransactionID = " & transID & " AND oc.ComputerID = " & transComID & _
                            " AND oc.CommentForOrderID = " & orderLinkID & _
                            " AND " & _
                            " od.TransactionID = oc.TransactionID AND od.ComputerID = oc.ComputerID AND od.OrderDetailID = oc.OrderDetailID " & _
                            "Order by oc.OrderDetailID "
        Return dbUtil.List(sql, objCnn)
    End Function

    ''' <summary>
    ''' Transaction-level form, which reads the links stored with CommentForOrderID 0.
    ''' </summary>
    Public Shared Function GetCommentIDForOrderTransaction(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, _
                                                      ByVal objCnn As MySqlConnection, _
                                                      ByVal transID As Integer, _
                                                      ByVal transComID As Integer) As DataTable
        'get the orderdetailid lists that has the same orderlinkid In orderCommentlinkfront
        Return GetCommentIDForOrderDetail(dbUtil, objCnn, transID, transComID, 0)
    End Function

    ''' <summary>
    ''' Returns the comment lines attached to orderLinkID with full Products columns and the line's
    ''' pricing, status and print fields, sorted by OrderDetailID.
    ''' </summary>
    Public Shared Function GetCommentForOrderDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, _
                                                    ByVal objCnn As MySqlConnection, _
                                                    ByVal transID As Integer, _
                                                    ByVal transComID As Integer, _
                                                    ByVal orderLinkID As Integer) As DataTable

        ' The Products join also drops comment lines whose ProductID has no Products row.
        Dim sql As String = "Select od.OrderDetailID, od.ProductID, p.*, " & _
                            "od.Amount, od.Comment,  " & _
                            " od.ProductSetType, od.Price, od.VATType, od.DiscountAllow, od.PromotionPriceID, od.PromotionNPriceID,  " & _
                            " od.HasServiceCharge, od.RetailPrice, od.MinimumPrice, oc.CommentForOrderID, od.OrderStatusID, od.PrintStatus " & _
                           "From OrderDetailFront od, Products p, OrderCommentLinkFront oc " & _
                           "Where p.ProductID = od.ProductID AND od.TransactionID = " & transID & " AND  " & _
                           " od.ComputerID = " & transComID & " AND oc.CommentForOrderID = " & orderLinkID & " AND  " & _
                           " od.TransactionID = oc.TransactionID AND od.ComputerID = oc.ComputerID AND  " & _
                           " od.OrderDetailID = oc.OrderDetailID  Order by od.OrderDetailID "
        Return dbUtil.List(sql, objCnn)
    End Function

    ''' <summary>
    ''' Same join as GetCommentForOrderDetail, but for several annotated lines at once. It selects
    ''' only the name, code and RequireAddAmountForProduct from Products instead of p.*.
    ''' </summary>
    Public Shared Function GetCommentForGroupOfOrderDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, _
                                          ByVal objCnn As MySqlConnection, _
                                          ByVal transID As Integer, _
                                          ByVal transComID As Integer, _
                                          ByVal groupOfOrderLinkID As String) As DataTable

        ' groupOfOrderLinkID goes inside IN (...) as given, so it must be a non-empty
        ' comma-separated list such as "12, 15".
        Dim sql As String = "Select od.OrderDetailID, od.ProductID, p.ProductName, p.ProductCode, " & _
                            "od.Amount, od.Comment,  " & _
                            " od.ProductSetType, od.Price, od.VATType, od.DiscountAllow, od.PromotionPriceID, od.PromotionNPriceID,  " & _
                            " od.HasServiceCharge, od.RetailPrice, od.MinimumPrice, oc.CommentForOrderID, od.OrderStatusID, od.PrintStatus, " & _
                            "  p.RequireAddAmountForProduct " & _
                           "From OrderDetailFront od, Products p, OrderCommentLinkFront oc " & _
                           "Where p.ProductID = od.ProductID AND od.TransactionID = " & transID & " AND  " & _
                           " od.ComputerID = " & transComID & " AND oc.CommentForOrderID IN (" & groupOfOrderLinkID & ") AND  " & _
                           " od.TransactionID = oc.TransactionID AND od.ComputerID = oc.ComputerID AND  " & _
                           " od.OrderDetailID = oc.OrderDetailID  Order by od.OrderDetailID "
        Return dbUtil.List(sql, objCnn)
    End Function
    ''' <summary>
    ''' Transaction-level form of GetCommentForOrderDetail, which uses CommentForOrderID 0.
    ''' </summary>
    Public Shared Function GetCommentForOrderTransaction(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, _
                                                      ByVal objCnn As MySqlConnection, _
                                                      ByVal transID As Integer, _
                                                      ByVal transComID As Integer) As DataTable

        'get the orderdetailid lists that has the same orderlinkid In orderCommentlinkfront
        Return GetCommentForOrderDetail(dbUtil, objCnn, transID, transComID, 0)

    End Function

    ''' <summary>
    ''' Deletes the links that point at one annotated line. The comment order lines themselves stay
    ''' in OrderDetailFront.
    ''' </summary>
    Public Shared Function DeleteCommentForOrderInCommentLink(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, _
                                               ByVal objCnn As MySqlConnection, _
                                               ByVal objTrans As MySqlTransaction, _
                                               ByVal commentForOrderID As Integer, _
                                               ByVal transID As Integer, _
                                               ByVal transComID As Integer) As Integer

        Dim sql As String = "Delete From OrderCommentLinkFront " & _
                   "Where CommentForOrderID = " & commentForOrderID & _
                   " AND TransactionID = " & transID & _
                   " AND ComputerID = " & transComID
        dbUtil.sqlExecute(sql, objCnn, objTrans)

    End Function
    ''' <summary>
    ''' Deletes links by the comments' own OrderDetailIDs. commentOrderID is a non-empty
    ''' comma-separated list placed inside IN (...).
    ''' </summary>
    Public Shared Function DeleteOrderInCommentLink(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, _
                                      ByVal objCnn As MySqlConnection, _
                                      ByVal objTrans As MySqlTransaction, _
                                      ByVal commentOrderID As String, _
                                      ByVal transID As Integer, _
                                      ByVal transComID As Integer) As Integer

        Dim sql As String = "Delete From OrderCommentLinkFront " & _
                   "Where TransactionID = " & transID & _
                   " AND ComputerID = " & transComID & _
                   " AND  OrderDetailID In ( " & commentOrderID & ") "
        dbUtil.sqlExecute(sql, objCnn, objTrans)

    End Function

    ''' <summary>
    ''' Lists non-deleted out-of-stock products whose group and department are not deleted, within
    ''' one product level.
    ''' </summary>
    Public Shared Function ListOutOfStockProductName(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal productLevelID As Integer, ByVal saleDate As String, ByVal orderBy As String) As DataTable
        ' A level with linked groups is restricted to those groups. Otherwise the filter falls
        ' back to groups whose own ProductLevelID matches.
        Dim productGroupID As String = POSDBSQLFront.POSProductSQL.GetProductGroupFromProductLevelLinkGroup(dbUtil, objCnn, productLevelID)
        Dim subSQL As String
        If productGroupID = "" Then
            subSQL = " AND pg.ProductLevelID = " & productLevelID & " "
        Else
            subSQL = " AND pg.ProductGroupID IN (" & productGroupID & ") "
        End If
        ' Any orderBy text the caller passes replaces the default sort completely and is appended
        ' to the SQL as given.
        If orderBy = "" Then
            orderBy = " ProductOrdering, ProductName ASC "
        End If
        ' saleDate is inserted without quotes, so the caller must pass text that is already a
        ' valid SQL date expression. A NULL ProductExpireDateTime counts as never expiring.
        Dim sql = "SELECT ProductID, ProductCode, ProductName, IsOutOfStock FROM Products p, ProductDept pd, ProductGroup pg " & _
                    "Where p.ProductDeptID = pd.ProductDeptID AND pd.ProductGroupID = pg.ProductGroupID AND " & _
                     " pg.Deleted = 0 AND pd.Deleted = 0 AND " & _
                     " p.Deleted = 0 AND p.IsOutOfStock = 1 AND (p.ProductExpireDateTime >= " & saleDate & _
                     " OR " & _
                " p.ProductExpireDateTime IS NULL) " & subSQL & _
                "Order by " & orderBy
        Return dbUtil.List(sql, objCnn)
    End Function

    ''' <summary>
    ''' Returns True when at least one ProductBuffetSetting row has this product as ProductBuffetID.
    ''' Only the row count is used.
    ''' </summary>
    Public Shared Function IsBuffetProduct(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal productID As Integer) As Boolean
        Dim sql As String = "Select * From ProductBuffetSetting Where ProductBuffetID = " & productID
        Dim dtProperty As DataTable = dbUtil.List(sql, objCnn)
        If dtProperty.Rows.Count = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns the prepaid settings of the product. The table is empty when the product has none.
    ''' </summary>
    Public Shared Function GetPrepaidProductDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal productID As Integer) As DataTable
        Dim sql As String = "Select * From ProductPrepaidSetting Where ProductPrepaidID = " & productID
        Return dbUtil.List(sql, objCnn)
    End Function

    ''' <summary>
    ''' Changes a line's sale mode together with its new Price, RetailPrice and service-charge flag
    ''' in one statement, so the line never holds the new mode with the old prices. The caller
    ''' supplies the recalculated values.
    ''' </summary>
    Public Shared Function UpdateOrderSaleMode(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, _
                                        ByVal orderID As Integer, _
                                        ByVal transID As Integer, _
                                        ByVal transComID As Integer, _
                                        ByVal changeToSaleMode As Integer, _
                                        ByVal newRetailPrice As Decimal, ByVal newPrice As Decimal, ByVal newHasServiceCharge As Integer) As Integer

        Dim sql As String

        sql = "Update OrderDetailFront " & _
              "Set SaleMode = " & changeToSaleMode & ", Price = " & newPrice & ", RetailPrice = " & newRetailPrice & _
              ", HasServiceCharge = " & newHasServiceCharge & " Where OrderDetailID = " & orderID & _
              " AND TransactionID = " & transID & " AND ComputerID = " & transComID
        dbUtil.sqlExecute(sql, objCnn, objTrans)

    End Function

    ''' <summary>
    ''' Returns full Products rows, not only IDs, for products enabled in one sale mode.
    ''' </summary>
    Public Shared Function ListProductIDFromSaleMode(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal saleMode As Integer, ByVal groupOfProductID As String) As DataTable
        Dim sql As String
        ' The column name is built from the number, so saleMode 3 tests SaleMode3 = 1. That column
        ' must exist in Products.
        sql = "Select * From Products " & _
              "Where SaleMode" & saleMode & " = 1 "
        ' An empty groupOfProductID returns every product enabled in the mode.
        If groupOfProductID <> "" Then
            sql = sql & " AND ProductID IN (" & groupOfProductID & ")"
        End If

        Return dbUtil.List(sql, objCnn)

    End Function
    ''' <summary>
    ''' The sizes of a size product: its component products in the sale mode, from the component
    ''' group active on saleDate, in component order.
    ''' </summary>
    Public Shared Function ListProductSize(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal productID As Integer, ByVal saleMode As Integer, ByVal saleDate As Date) As DataTable
        ' The component group must match product and sale mode and be active on the date, with a
        ' NULL EndDate meaning open-ended. An EndDate equal to the sale day still qualifies. Each
        ' size is the Products row of pc.MaterialID.
        Dim sql As String = "Select p.* From Products p, PComponentGroup pcg, ProductComponent pc " & _
              "Where pcg.ProductID = @productID AND pcg.SaleMode = @saleMode AND pcg.StartDate <= @saleDate " & _
              "AND (pcg.EndDate IS NULL OR pcg.EndDate >= @saleDate) AND pc.PGroupID = pcg.PGroupID " & _
              "AND pc.ProductID = pcg.ProductID AND pc.SaleMode = pcg.SaleMode AND p.ProductID = pc.MaterialID " & _
              "AND p.Deleted = 0 Order by pc.PComponentID"
        Dim dtResult As New DataTable
        ' The values are bound as parameters rather than concatenated. Using blocks dispose the
        ' command and adapter but not objCnn.
        Using cmd As New MySqlCommand(sql, objCnn)
            cmd.Parameters.AddWithValue("@productID", productID)
            cmd.Parameters.AddWithValue("@saleMode", saleMode)
            ' Only the calendar date is bound, with its time set to midnight.
            cmd.Parameters.AddWithValue("@saleDate", saleDate.Date)
            Using adapter As New MySqlDataAdapter(cmd)
                ' Fill opens the connection itself if it is closed and leaves it in the state it
                ' found it.
                adapter.Fill(dtResult)
            End Using
        End Using
        Return dtResult
    End Function
    ''' <summary>
    ''' Reports whether the first Property row enables kitchen printers. A missing row gives False.
    ''' </summary>
    Public Shared Function HasKitchenPrinterSystem(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection) As Boolean
        Dim sql As String
        Dim dtProperty As DataTable
        sql = "Select KitchenPrinterInSystem From Property "
        dtProperty = dbUtil.List(sql, objCnn)
        If dtProperty.Rows.Count = 0 Then
            Return False
        End If
        ' The late-bound comparisons accept the flag stored either as a boolean or as 0/1. Any
        ' other value reaches End Function, which yields the Boolean default, False.
        If (dtProperty.Rows(0)("KitchenPrinterInSystem") = False) Or (dtProperty.Rows(0)("KitchenPrinterInSystem") = 0) Then
            Return False
        End If
        If (dtProperty.Rows(0)("KitchenPrinterInSystem") = True) Or (dtProperty.Rows(0)("KitchenPrinterInSystem") = 1) Then
            Return True
        End If
    End Function

    ''' <summary>
    ''' Lists non-deleted printers ordered by PrinterID, excluding notPrinterID. An ID that matches
    ''' no printer excludes nothing.
    ''' </summary>
    Public Shared Function GetPrinterList(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal notPrinterID As Integer) As DataTable
        Dim str As String = "Select PrinterID, PrinterName, PrinterDeviceName From Printers " & _
                "Where Deleted = 0 " & _
                "AND PrinterID <> " & notPrinterID & _
                " Order by PrinterID "
        Return dbUtil.List(str, objCnn)
    End Function

End Class
