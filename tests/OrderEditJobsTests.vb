Imports POSTypeClass

''' <summary>
''' J7, J8, J12, J13, J14, J19, J20, J24 and J30: comments, cloning, deleting, editing, moving, sale modes
''' and seat/group numbers of orders, through POSManageOrderModule as the front end calls it.
''' </summary>
<Collection("Database")>
Public Class OrderEditJobsTests
    Implements IDisposable
    ''' <summary>
    ''' Shared TestDatabase handed in by xUnit for the "Database" collection. Rows written by one
    ''' test stay for later tests, so inserts use INSERT IGNORE and tests that change shared rows
    ''' put them back.
    ''' </summary>
    Private ReadOnly db As TestDatabase

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this seeding runs before every test. INSERT
    ''' IGNORE turns the repeat runs into no-ops instead of duplicate-key failures.
    ''' </summary>
    Public Sub New(ByVal database As TestDatabase)
        db = database
        ' Rows of this class use ids 2000-2999. Comment products, sold in sale modes 1 and 2: 2001 a plain
        ' comment, 2002 a priced comment that asks an amount, 2003 and 2004 transaction comments. 2010 a
        ' juice sold in sale mode 1 (40) and 2 (45).
        db.DBUtil.sqlExecute("INSERT IGNORE INTO Products(ProductID, ProductCode, ProductName, ProductDeptID, ProductTypeID, ProductSet, VATType, RequireAddAmountForProduct, DiscountAllow, SaleMode1, SaleMode2) VALUES " &
                             "(2001, 'M01', 'No sugar', 1, 0, 14, 1, 0, 0, 1, 1), (2002, 'M02', 'Extra shot', 1, 0, 15, 1, 1, 0, 1, 1), (2003, 'M03', 'Rush', 1, 0, 16, 1, 0, 0, 1, 1), " &
                             "(2004, 'M04', 'Bag', 1, 0, 16, 1, 0, 0, 1, 1), (2010, 'J010', 'Juice', 1, 2, 0, 1, 0, 1, 1, 1)", db.Conn)
        ' The juice price rows cover a date window wide enough for any test date.
        ' ChangesSaleModeOfOrders relies on the mode 2 price of 45 replacing the mode 1 price of
        ' 40.
        db.DBUtil.sqlExecute("INSERT IGNORE INTO ProductPrice(ProductID, SaleMode, ProductPrice, FromDate, ToDate, MainPrice) VALUES (2010, 1, 40, '2000-01-01', '2099-12-31', 1), (2010, 2, 45, '2000-01-01', '2099-12-31', 1)", db.Conn)
    End Sub

    ''' <summary>Puts back the shop and computer settings that a test changed in the session.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Re-reads shop 1's row into the session after each test. This undoes in-memory changes to
        ' HasBuffetFeature or AllowEditPrintedOrder. The static flags POSAmountWhenAddOrderType,
        ' POSAssignSeatWhenOrder and POSAssignGroupNoWhenOrder are not reset here, so the tests
        ' that change them restore them in Finally blocks.
        FrontUtil.clsUtilData.POSShopProperty = db.DBUtil.List("SELECT * FROM ShopProperty WHERE ShopID = 1", db.Conn).Rows(0)
        ' Restores computer 1's row the same way. This undoes PrintToKitchen and
        ' PrintVoidOrderOption set by the kitchen-printing tests.
        FrontUtil.clsUtilData.POSComputerProperty = db.DBUtil.List("SELECT * FROM ComputerProperty WHERE ComputerID = 1", db.Conn).Rows(0)
    End Sub

    ''' <summary>
    ''' Returns the first in-memory order with the product ID, in list order. First throws if there
    ''' is none. When one product has several rows, as in RaisedAmountAddsRowsOfOneUnit, only the
    ''' earliest one is returned.
    ''' </summary>
    Private Shared Function OrderOf(ByVal fe As FrontEnd, ByVal productID As Integer) As Data_OrderDetail
        Return fe.Trans.OrderList.First(Function(o) o.iProductID = productID)
    End Function

    ''' <summary>
    ''' The optional filter is appended right after the ComputerID clause, so it must start with "
    ''' AND". Example: " AND ProductID = 2". Sorting by OrderDetailID makes Rows(0) the
    ''' earliest-added order, which the index-based assertions rely on.
    ''' </summary>
    Private Shared Function OrderRows(ByVal fe As FrontEnd, Optional ByVal where As String = "") As DataTable
        Return fe.Rows("SELECT * FROM OrderDetailFront WHERE TransactionID = " & fe.Trans.TransactionID & " AND ComputerID = " & fe.Trans.ComputerID & where & " ORDER BY OrderDetailID")
    End Function

    ''' <summary>J7: comments on an order and on the transaction, read back; a priced comment counts in the summary.</summary>
    <Fact>
    Public Sub CommentsOnOrderAndTransaction()
        ' A new FrontEnd per test gives its own transaction. This keeps its OrderDetailFront rows
        ' apart from those of other tests when queries filter by TransactionID.
        Dim fe As New FrontEnd(db)
        ' Per the OrderOf lookups below, C001 yields product 1 (coffee) and T002 product 2 (tea).
        fe.Add("C001")
        fe.Add("T002")
        Dim coffee As Data_OrderDetail = OrderOf(fe, 1)
        Dim resultText As String = ""
        ' Three comments: a plain one, a priced one, and 2999, which is not seeded. The assertions
        ' below show how they are stored. The plain comment is kept with amount 1 although 3 is
        ' passed. The priced one gets amount 2 and row price 10 but reads back a comment price of
        ' 20. 2999 is not read back.
        Dim comments As New List(Of Data_CommentForOrder) From {
            Data_CommentForOrder.NewCommentForOrderProduct(2001, "No sugar", 3, 0, 14, 0, 0, 0),
            Data_CommentForOrder.NewCommentForOrderProduct(2002, "Extra shot", 2, 20, 15, 0, 0, 1),
            Data_CommentForOrder.NewCommentForOrderProduct(2999, "Unknown", 1, 0, 14, 0, 0, 0)}
        ' resultText is passed as the assertion message, so a failure shows the module's own
        ' reason. "hot" is free text kept on the coffee's own row, checked below.
        Assert.True(fe.OrderModule.AddCommentToOrder(coffee, comments, "hot", fe.Trans, resultText), resultText)

        ' Rows come back in OrderDetailID order, so the plain comment 2001 is Rows(0) and the
        ' priced 2002 is Rows(1).
        Dim rows As DataTable = OrderRows(fe, " AND ProductID IN (2001, 2002)")
        Assert.Equal(2, rows.Rows.Count)
        Assert.Equal(1D, CDec(rows.Rows(0)("Amount")))
        Assert.Equal(2D, CDec(rows.Rows(1)("Amount")))
        Assert.Equal(10D, CDec(rows.Rows(1)("Price")))
        ' The free-text comment sits in the Comment column of the coffee's row, found by its
        ' OrderDetailID rather than by product.
        Assert.Equal("hot", fe.Rows("SELECT Comment FROM OrderDetailFront WHERE TransactionID = " & fe.Trans.TransactionID & " AND OrderDetailID = " & coffee.iOrderID).Rows(0)(0))

        Dim readBack As New List(Of Data_CommentForOrder)
        ' The comment list of the coffee is read back by its order ID. Only the two seeded comment
        ' products appear, in the order they were added.
        Assert.True(fe.OrderModule.GetCurrentCommentOrderList(coffee.iOrderID, fe.Trans, readBack, resultText), resultText)
        Assert.Equal({2001, 2002}, readBack.Select(Function(c) c.iCommentID).ToArray())
        ' The read-back comment price is 20, as passed. The stored row holds 10 per unit with
        ' amount 2.
        Assert.Equal(20D, readBack(1).fCommentPrice)

        ' A transaction comment is not tied to any order, unlike the order comments above.
        Dim transComments As New List(Of Data_CommentForOrder) From {Data_CommentForOrder.NewCommentForOrderProduct(2003, "Rush", 1, 0, 16, 0, 0, 0)}
        Assert.True(fe.OrderModule.AddTransactionComment(transComments, fe.Trans, resultText), resultText)
        ' The same readBack list is reused. Single below shows it ends holding only the
        ' transaction comment, with none of the order comments left in it.
        Assert.True(fe.OrderModule.GetCurrentCommentTransactionList(fe.Trans, readBack, resultText), resultText)
        Assert.Equal(2003, readBack.Single().iCommentID)
        ' The priced comment counts in the summary: removing it takes its 20 off.
        Dim withComment As Decimal = fe.Trans.TransactionSummary.fTotalRetailPrice
        ' Passing an empty list and empty text clears every comment of the coffee. The zero row
        ' count checked below shows this.
        Assert.True(fe.OrderModule.AddCommentToOrder(coffee, New List(Of Data_CommentForOrder), "", fe.Trans, resultText), resultText)
        ' Orders and discounts are reloaded before the summary is read, so the total reflects the
        ' removed comment.
        Assert.True(fe.OrderModule.RefreshTransactionOrderAndDiscountDetail(fe.Trans))
        Assert.Equal(withComment - 20D, fe.Trans.TransactionSummary.fTotalRetailPrice)
        Assert.Equal(0, OrderRows(fe, " AND ProductID IN (2001, 2002)").Rows.Count)
    End Sub

    ''' <summary>J8: the orders of another transaction are cloned into this one; an unknown transaction clones nothing; on a kitchen computer they reach the kitchen.</summary>
    <Fact>
    Public Sub ClonesOrdersOfAnotherTransaction()
        ' A paid bill 2001 in the tables of completed transactions: two coffees with a priced comment, and a tea.
        db.DBUtil.sqlExecute("INSERT IGNORE INTO OrderDetail(TransactionID, ComputerID, OrderDetailID, ProductID, ProductSetType, OrderStatusID, Amount, Price, RetailPrice, MinimumPrice, " &
                             "DiscountAllow, VATType, SaleMode, HasServiceCharge, PrinterID, ProductTotalPriceRoundingType) VALUES " &
                             "(2001, 1, 1, 1, 0, 1, 2, 50, 50, 50, 1, 1, 1, 1, '1', 1), (2001, 1, 2, 2002, 15, 1, 1, 10, 10, 10, 0, 1, 1, 0, '', 0), (2001, 1, 3, 2, 0, 1, 1, 35.5, 35.5, 35.5, 1, 1, 1, 1, '1', 1)", db.Conn)
        ' Links the priced comment row (OrderDetailID 2) to the coffee row (OrderDetailID 1) of
        ' bill 2001. This lets the clone recreate that link.
        db.DBUtil.sqlExecute("INSERT IGNORE INTO OrderCommentWithPriceDetail(TransactionID, ComputerID, OrderDetailID, OrderLinkID, ProductID, ProductSetType, Amount) VALUES (2001, 1, 2, 1, 2002, 15, 1)", db.Conn)
        ' The target is a fresh transaction with no orders, so every row found afterwards came
        ' from the clone.
        Dim fe As New FrontEnd(db)
        Dim resultText As String = ""
        ' Clones bill 2001 of computer 1 with a fixed timestamp. The assertions read that
        ' timestamp back as SubmitOrderDateTime, and staff 1 as OrderStaffID.
        Assert.True(fe.OrderModule.CloneOrderFromOtherTransaction(2001, 1, False, 1, pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(New Date(2020, 1, 2, 3, 4, 5)), fe.Trans, resultText), resultText)
        Dim rows As DataTable = OrderRows(fe)
        ' The cloned rows keep the source order: coffee, the comment 2002, then tea.
        Assert.Equal({1, 2002, 2}, rows.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("ProductID"))).ToArray())
        Assert.Equal(2D, CDec(rows.Rows(0)("Amount")))
        Assert.Equal(1, CInt(rows.Rows(0)("OrderStaffID")))
        Assert.Equal(New Date(2020, 1, 2, 3, 4, 5), CDate(rows.Rows(0)("SubmitOrderDateTime")))
        ' The in-memory order list is filled as well as the table, one entry per cloned row.
        Assert.Equal(3, fe.Trans.OrderList.Count)
        Assert.Equal(2D, OrderOf(fe, 1).fAmount)
        Dim comments As New List(Of Data_CommentForOrder)
        ' The comment link survives cloning: the new coffee lists 2002 as its only comment.
        Assert.True(fe.OrderModule.GetCurrentCommentOrderList(OrderOf(fe, 1).iOrderID, fe.Trans, comments, resultText), resultText)
        Assert.Equal(2002, comments.Single().iCommentID)

        Dim empty As New FrontEnd(db)
        ' An unknown source bill still returns True but adds nothing. "NOW()" is passed as SQL
        ' text where the first call used a formatted date.
        Assert.True(empty.OrderModule.CloneOrderFromOtherTransaction(99999, 1, False, 1, "NOW()", empty.Trans, resultText), resultText)
        Assert.Empty(empty.Trans.OrderList)

        ' On the kitchen computer the cloned lines wait for the kitchen (2); the submit prints the two with a printer and makes all 1.
        Dim kitchen As New FrontEnd(db, 1, 2)
        ' A lambda, so each call re-queries the rows and shows statuses as they are at that
        ' moment.
        Dim statuses = Function() OrderRows(kitchen).Rows.Cast(Of DataRow).Select(Function(r) CInt(r("OrderStatusID"))).ToArray()
        ' The kitchen front end (computer 2) clones the same bill. The rows land with status 2
        ' instead of the status 1 stored in the source.
        Assert.True(kitchen.OrderModule.CloneOrderFromOtherTransaction(2001, 1, False, 1, "NOW()", kitchen.Trans, resultText), resultText)
        Assert.Equal({2, 2, 2}, statuses())
        ' Submitting with printing turns every line to status 1, including the comment row that
        ' has no printer.
        Assert.True(kitchen.OrderModule.SubmitAndPrintProduct(True, FrontUtil.clsUtilData.POSStaffData, False, kitchen.Trans, resultText), resultText)
        Assert.Equal({1, 1, 1}, statuses())
        ' The print-job count filters on computer 2, the kitchen front end's ComputerID. Only
        ' source rows 1 and 3 carry PrinterID '1'.
        Assert.Equal(2, kitchen.Rows("SELECT * FROM PrintJobOrderDetailFront WHERE TransactionID = " & kitchen.Trans.TransactionID & " AND ComputerID = 2").Rows.Count)
    End Sub

    ''' <summary>J12: all orders of a sale are deleted, keeping or dropping the transaction's extras; printed orders block it when kitchen printing is on.</summary>
    <Fact>
    Public Sub DeletesAllOrdersOfFastFoodSale()
        ' Coffee and tea are added, giving two open rows for the delete to act on.
        Dim fe As New FrontEnd(db)
        fe.Add("C001")
        fe.Add("T002")
        Dim resultText As String = ""
        ' Sets kitchen printing on the in-memory computer row. Dispose reloads it after the test.
        FrontUtil.clsUtilData.POSComputerProperty("PrintToKitchen") = 1
        ' With kitchen printing on, the delete is refused with a message, and both rows stay.
        Assert.False(fe.OrderModule.DeleteAllFastFoodAndRetailOrder(False, fe.Trans, resultText))
        Assert.NotEqual("", resultText)
        Assert.Equal(2, OrderRows(fe).Rows.Count)
        FrontUtil.clsUtilData.POSComputerProperty("PrintToKitchen") = 0
        ' A printed bill detail blocks it too while orders are still open.
        fe.Trans.NoPrintBillDetail = 1
        ' NoPrintBillDetail set to 1 also refuses the delete while the two orders remain.
        Assert.False(fe.OrderModule.DeleteAllFastFoodAndRetailOrder(False, fe.Trans, resultText))
        Assert.Equal(2, OrderRows(fe).Rows.Count)
        fe.Trans.NoPrintBillDetail = 0

        ' With both blocks cleared, False (keep the transaction's extras) deletes every order.
        Assert.True(fe.OrderModule.DeleteAllFastFoodAndRetailOrder(False, fe.Trans, resultText), resultText)
        ' The rows, the in-memory list and the summary total are all emptied.
        Assert.Equal(0, OrderRows(fe).Rows.Count)
        Assert.Empty(fe.Trans.OrderList)
        Assert.Equal(0D, fe.Trans.TransactionSummary.fTotalRetailPrice)
        ' The transaction header is updated too: HasOrder drops to 0.
        Assert.Equal(0, CInt(fe.Rows("SELECT HasOrder FROM OrderTransactionFront WHERE TransactionID = " & fe.Trans.TransactionID & " AND ComputerID = 1").Rows(0)(0)))

        ' Deleting with the transaction also drops its other income.
        Dim other As New FrontEnd(db)
        other.Add("C001")
        ' Other income is written straight to the table and mirrored in the in-memory list on the
        ' next line. The delete can then act on both.
        db.DBUtil.sqlExecute("INSERT INTO OrderTransactionOtherIncomeDetailFront(TransactionID, ComputerID, IncomeDetailID, IncomeTypeID, IncomeAmount, Income) VALUES (" & other.Trans.TransactionID & ", 1, 1, 1, 1, 10)", db.Conn)
        other.Trans.OtherIncomeList.Add(Data_OtherIncome.NewOtherIncome(1, 1, "", "", "", 1, 10, 0, 1, "", 0, True, 0, 0, 0, Nothing))
        ' ... and the rows of its two manually selected vouchers.
        For Each priceGroupID As Integer In {11, 12}
            ' Each voucher is marked manually selected in memory and given a matching
            ' OrderSelectPromotionTemp row. Price groups 11 and 12 make two rows.
            other.Trans.TransactionDiscountDetail.VoucherDetailList.Add(New VoucherDetail_Data With {.PriceGroupID = priceGroupID, .IsManualSelectPromotion = 1})
            db.DBUtil.sqlExecute("INSERT INTO OrderSelectPromotionTemp(TransactionID, ComputerID, PriceGroupID) VALUES (" & other.Trans.TransactionID & ", 1, " & priceGroupID & ")", db.Conn)
        Next
        ' True asks the delete to drop the transaction's extras along with its orders. The three
        ' checks after it cover vouchers, orders and other income.
        Assert.True(other.OrderModule.DeleteAllFastFoodAndRetailOrder(True, other.Trans, resultText), resultText)
        Assert.Equal(0, other.Rows("SELECT * FROM OrderSelectPromotionTemp WHERE TransactionID = " & other.Trans.TransactionID).Rows.Count)
        Assert.Equal(0, OrderRows(other).Rows.Count)
        Assert.Equal(0, other.Rows("SELECT * FROM OrderTransactionOtherIncomeDetailFront WHERE TransactionID = " & other.Trans.TransactionID).Rows.Count)
    End Sub

    ''' <summary>J13: the amount of an order changes by the given step and its price is set; an amount of 0 and an unknown order are refused.</summary>
    <Fact>
    Public Sub EditsOrderAmountAndPrice()
        Dim fe As New FrontEnd(db)
        fe.Add("C001")
        fe.Add("T002")
        Dim coffee As Data_OrderDetail = OrderOf(fe, 1)
        Dim tea As Data_OrderDetail = OrderOf(fe, 2)
        Dim resultText As String = ""
        ' The amount changes by a step, not to a value: coffee goes from 1 to 1 + 2 = 3.
        Assert.True(fe.OrderModule.EditOrderAmount(coffee.iOrderID, 2, fe.Trans, resultText), resultText)
        ' Sets tea's unit price to 30, leaving its amount at 1.
        Assert.True(fe.OrderModule.EditOrderPrice(tea.iOrderID, 30, fe.Trans, resultText), resultText)
        Dim rows As DataTable = OrderRows(fe)
        Assert.Equal(3D, CDec(rows.Rows(0)("Amount")))
        Assert.Equal(1D, CDec(rows.Rows(1)("Amount")))
        Assert.Equal(30D, CDec(rows.Rows(1)("Price")))
        Assert.Equal(3D, OrderOf(fe, 1).fAmount)
        ' Total price follows the new amount: 3 × 50 = 150.
        Assert.Equal(150D, OrderOf(fe, 1).fTotalPrice)
        Assert.Equal(30D, OrderOf(fe, 2).fPricePerUnit)

        ' A step of -1 would take tea from 1 to 0, so it is refused with a message.
        Assert.False(fe.OrderModule.EditOrderAmount(tea.iOrderID, -1, fe.Trans, resultText))
        Assert.NotEqual("", resultText)
        ' An unknown order ID is refused with the exact text "Order Not Found".
        Assert.False(fe.OrderModule.EditOrderAmount(9999, 1, fe.Trans, resultText))
        Assert.Equal("Order Not Found", resultText)
        ' Neither refused call changed tea's stored amount.
        Assert.Equal(1D, CDec(OrderRows(fe).Rows(1)("Amount")))
    End Sub

    ''' <summary>J14: orders are deleted whole or by part of their amount; an unknown order deletes nothing.</summary>
    <Fact>
    Public Sub DeletesOrdersWholeOrByAmount()
        Dim fe As New FrontEnd(db)
        fe.Add("C001")
        ' Tea is added with amount 3, so part of it can be deleted.
        fe.Add("T002", 3)
        Dim coffee As Data_OrderDetail = OrderOf(fe, 1)
        Dim tea As Data_OrderDetail = OrderOf(fe, 2)
        Dim resultText As String = ""
        ' Deleting an unknown order ID returns True and removes nothing; both rows remain.
        Assert.True(fe.OrderModule.DeleteOrderInTransaction({9999}, fe.Trans, 1, resultText), resultText)
        Assert.Equal(2, OrderRows(fe).Rows.Count)

        ' Deleting 1 of tea's 3 units leaves 2, in the table and in memory.
        Assert.True(fe.OrderModule.DeleteOrderWithAmountInTransaction(tea.iOrderID, 1, fe.Trans, 1, resultText), resultText)
        Assert.Equal(2D, CDec(OrderRows(fe, " AND ProductID = 2").Rows(0)("Amount")))
        Assert.Equal(2D, OrderOf(fe, 2).fAmount)

        ' Whole-order delete takes the coffee row out of both the table and the list.
        Assert.True(fe.OrderModule.DeleteOrderInTransaction({coffee.iOrderID}, fe.Trans, 1, resultText), resultText)
        Assert.Equal(0, OrderRows(fe, " AND ProductID = 1").Rows.Count)
        Assert.DoesNotContain(fe.Trans.OrderList, Function(o) o.iProductID = 1)

        ' Deleting the whole amount or more deletes the order.
        Assert.True(fe.OrderModule.DeleteOrderWithAmountInTransaction(tea.iOrderID, 5, fe.Trans, 1, resultText), resultText)
        ' Asking to delete 5 of tea's remaining 2 removes the row; no negative amount is kept.
        Assert.Equal(0, OrderRows(fe).Rows.Count)
        Assert.Empty(fe.Trans.OrderList)
    End Sub

    ''' <summary>J19: a flexible product asking an amount is not added as copies; a buffet product wins when the shop has buffets.</summary>
    <Fact>
    Public Sub FlexibleAddProductType()
        ' Both products are ProductSet 7. Only 2021 has RequireAddAmountForProduct set, which is
        ' what separates the first two results.
        db.DBUtil.sqlExecute("INSERT IGNORE INTO Products(ProductID, ProductCode, ProductName, ProductSet, RequireAddAmountForProduct) VALUES (2020, 'F020', 'Lunch set', 7, 0), (2021, 'F021', 'Salad bar', 7, 1)", db.Conn)
        ' A buffet setting row for 2021, which only matters once the shop's buffet feature is on.
        db.DBUtil.sqlExecute("INSERT IGNORE INTO ProductBuffetSetting(ProductBuffetID) VALUES (2021)", db.Conn)
        Dim fe As New FrontEnd(db)
        Assert.Equal(POSManageOrderModule.FlexibleAddProductType.NormalFlexible, fe.OrderModule.GetFlexibleAddProductType(2020))
        Assert.Equal(POSManageOrderModule.FlexibleAddProductType.NotAddFlexibleAsCopyOfAddAmount, fe.OrderModule.GetFlexibleAddProductType(2021))
        ' A product with no Products row falls back to NormalFlexible rather than failing.
        Assert.Equal(POSManageOrderModule.FlexibleAddProductType.NormalFlexible, fe.OrderModule.GetFlexibleAddProductType(2999))
        ' Turning HasBuffetFeature on makes 2021 a BuffetProduct, ahead of its amount flag.
        ' Dispose restores the shop row.
        FrontUtil.clsUtilData.POSShopProperty("HasBuffetFeature") = 1
        Assert.Equal(POSManageOrderModule.FlexibleAddProductType.BuffetProduct, fe.OrderModule.GetFlexibleAddProductType(2021))
    End Sub

    ''' <summary>J20: an order is copied with part of its amount to a new order row of another transaction.</summary>
    <Fact>
    Public Sub CopiesOrderToNewOrderRow()
        Dim source As New FrontEnd(db)
        ' The source coffee has amount 3, so copying 2 leaves something to compare.
        source.Add("C001", 3)
        Dim coffee As Data_OrderDetail = OrderOf(source, 1)
        Dim fe As New FrontEnd(db)
        fe.Add("T002")
        Dim resultText As String = "", newIDs As String = ""
        ' Copies the source coffee into fe's transaction. Among the positional arguments is the
        ' amount 2, which the copied row's Amount confirms.
        Assert.True(fe.OrderModule.CopyOrderToNewOrderDetailFront(source.Trans.TransactionID, 1, coffee.iOrderID, 0, fe.Trans.TransactionID, 1, 0, 1, 0, 2, 1, 1, Date.Now, Date.Today, 0, "", newIDs, resultText), resultText)
        Dim rows As DataTable = OrderRows(fe, " AND ProductID = 1")
        Assert.Equal(1, rows.Rows.Count)
        Assert.Equal(2D, CDec(rows.Rows(0)("Amount")))
        Assert.Equal(50D, CDec(rows.Rows(0)("Price")))
        ' newIDs receives the new OrderDetailID, possibly followed by a comma and space, hence the
        ' TrimEnd.
        Assert.Equal(CStr(rows.Rows(0)("OrderDetailID")), newIDs.TrimEnd(","c, " "c))
        ' The source row keeps its 3: this is a copy, not a move.
        Assert.Equal(3D, CDec(OrderRows(source).Rows(0)("Amount")))

        ' Preset to "x" so the next assertion proves newIDs is reset to "" when the source order
        ' is unknown.
        newIDs = "x"
        Assert.True(fe.OrderModule.CopyOrderToNewOrderDetailFront(source.Trans.TransactionID, 1, 9999, 0, fe.Trans.TransactionID, 1, 0, 1, 0, 1, 1, 1, Date.Now, Date.Today, 0, "", newIDs, resultText), resultText)
        Assert.Equal("", newIDs)
        ' The failed copy added nothing: fe still holds only its tea and the first copied coffee.
        Assert.Equal(2, OrderRows(fe).Rows.Count)

        ' A separate flexible set is copied with its drink; the history names each line's own source.
        Dim lunchSource As FrontEnd = AddLunchSet("xcmdProduct2")
        ' The set row of a lunch set whose drink is tea (xcmdProduct2).
        Dim lunch As Data_OrderDetail = OrderOf(lunchSource, 2030)
        ' Copies the set (product 2030, ProductSet 7) with amount 1. The tea that belongs to it
        ' comes along.
        Assert.True(fe.OrderModule.CopyOrderToNewOrderDetailFront(lunchSource.Trans.TransactionID, 1, lunch.iOrderID, 0, fe.Trans.TransactionID, 1, 0, 2030, 7, 1, 1, 1, Date.Now, Date.Today, 2, "", newIDs, resultText), resultText)
        Dim history As DataTable = fe.Rows("SELECT ProductID, FromOrderDetailID FROM HistoryOfMoveOrderDetail WHERE FromTransactionID = " & lunchSource.Trans.TransactionID & " ORDER BY ProductID")
        ' History rows are sorted by ProductID, so tea (2) precedes the set (2030). Each names its
        ' own source order ID.
        Assert.Equal({"2:" & OrderOf(lunchSource, 2).iOrderID, "2030:" & lunch.iOrderID}, history.Rows.Cast(Of DataRow).Select(Function(r) r(0) & ":" & r(1)).ToArray())
    End Sub

    ''' <summary>J24: orders move to another sale mode at its price; a product not sold there stops the change.</summary>
    <Fact>
    Public Sub ChangesSaleModeOfOrders()
        Dim fe As New FrontEnd(db)
        fe.Add("J010")
        fe.Add("T002")
        Dim juice As Data_OrderDetail = OrderOf(fe, 2010)
        Dim tea As Data_OrderDetail = OrderOf(fe, 2)
        Dim resultText As String = ""
        ' Juice and tea are moved together to mode 2. The refusal message starts with the tea's
        ' quoted name.
        Assert.False(fe.OrderModule.ChangeOrderSaleModeInTransaction({juice.iOrderID, tea.iOrderID}, 2, fe.Trans, resultText))
        Assert.StartsWith("'Tea'", resultText)
        ' The juice keeps mode 1 after the refusal: nothing moves when any chosen order cannot.
        Assert.Equal(1, CInt(OrderRows(fe, " AND ProductID = 2010").Rows(0)("SaleMode")))

        ' Juice alone moves to mode 2.
        Assert.True(fe.OrderModule.ChangeOrderSaleModeInTransaction({juice.iOrderID}, 2, fe.Trans, resultText), resultText)
        Dim row As DataRow = OrderRows(fe, " AND ProductID = 2010").Rows(0)
        Assert.Equal(2, CInt(row("SaleMode")))
        ' The row takes the mode 2 price from ProductPrice, 45, instead of 40.
        Assert.Equal(45D, CDec(row("Price")))
        ' After the change the row's HasServiceCharge reads 0.
        Assert.Equal(0, CInt(row("HasServiceCharge")))
        Assert.Equal(2, OrderOf(fe, 2010).iSaleMode)
        Assert.Equal(45D, OrderOf(fe, 2010).fPricePerUnit)
        ' Tea was not in the list, so it stays in mode 1.
        Assert.Equal(1, OrderOf(fe, 2).iSaleMode)
    End Sub

    ''' <summary>J30: seat and group numbers are set on orders with their names; an unknown order changes nothing.</summary>
    <Fact>
    Public Sub SetsSeatAndGroupOfOrders()
        ' Seat 2001 'Seat A' and group 2001 'Starter'/'ST' give names to read back.
        db.DBUtil.sqlExecute("INSERT IGNORE INTO SeatNo(SeatID, SeatName, SeatOrdering) VALUES (2001, 'Seat A', 1)", db.Conn)
        db.DBUtil.sqlExecute("INSERT IGNORE INTO OrderGroupNoMapping(GroupNo, GroupNoName, GroupNoShortName) VALUES (2001, 'Starter', 'ST')", db.Conn)
        Dim fe As New FrontEnd(db)
        fe.Add("C001")
        fe.Add("T002")
        Dim coffee As Data_OrderDetail = OrderOf(fe, 1)
        Dim tea As Data_OrderDetail = OrderOf(fe, 2)
        Dim resultText As String = "", resultID As Integer = -1
        ' Sets the seat on both orders. The group set next goes on tea only.
        Assert.True(fe.OrderModule.SetSeatNoToOrderDetail(2001, {coffee.iOrderID, tea.iOrderID}, fe.Trans, resultID, resultText), resultText)
        Assert.True(fe.OrderModule.SetOrderGroupNoToOrderDetail(2001, {tea.iOrderID}, fe.Trans, resultID, resultText), resultText)
        ' resultID comes back 0 after a successful set; it was preset to -1.
        Assert.Equal(0, resultID)
        Dim rows As DataTable = OrderRows(fe)
        ' The assertion reads the seat ID from each row's StaffID column: both orders hold 2001.
        Assert.Equal({2001, 2001}, rows.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("StaffID"))).ToArray())
        ' Only tea gets group 2001; coffee's OrderGroupID stays 0.
        Assert.Equal({0, 2001}, rows.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("OrderGroupID"))).ToArray())
        Assert.Equal("Seat A", OrderOf(fe, 1).szSeatNo)
        Assert.Equal("ST", OrderOf(fe, 2).szGroupNoShortName)
        Assert.Equal(0, OrderOf(fe, 1).iGroupNo)

        ' Seat 0 for an unknown order returns True and leaves the coffee's stored seat at 2001.
        Assert.True(fe.OrderModule.SetSeatNoToOrderDetail(0, {9999}, fe.Trans, resultID, resultText), resultText)
        Assert.Equal(2001, CInt(OrderRows(fe).Rows(0)("StaffID")))
        ' The refreshed list reads the seat and group back from the rows, when the front end uses them.
        POSDBSQLFront.POSUtilSQL.POSAssignSeatWhenOrder = True
        ' Both flags are static and not reset by Dispose, so the Finally block puts them back to
        ' False.
        POSDBSQLFront.POSUtilSQL.POSAssignGroupNoWhenOrder = True
        Try
            ' The refresh reads seat and group names from the rows because both flags are on. The
            ' checks after the block show tea's seat and full group name.
            Assert.True(fe.OrderModule.RefreshTransactionOrderAndDiscountDetail(fe.Trans))
        Finally
            POSDBSQLFront.POSUtilSQL.POSAssignSeatWhenOrder = False
            POSDBSQLFront.POSUtilSQL.POSAssignGroupNoWhenOrder = False
        End Try
        Assert.Equal("Seat A", OrderOf(fe, 2).szSeatNo)
        Assert.Equal("Starter", OrderOf(fe, 2).szGroupNoName)
    End Sub

    ''' <summary>
    ''' The flexible set 2030 (120): one drink to choose (coffee or tea, group 2030) and any number of cookies
    ''' without a price (group 2031), added through its dialog with the given drink button.
    ''' </summary>
    Private Function AddLunchSet(ByVal drinkButton As String) As FrontEnd
        ' 2030 is the set (ProductSet 7) and 2031 the cookie. Their sale-mode and printer columns
        ' are filled so both can be ordered in mode 1.
        db.DBUtil.sqlExecute("INSERT IGNORE INTO Products(ProductID, ProductCode, ProductName, ProductDeptID, ProductTypeID, ProductSet, VATType, HasServiceCharge, PrinterID, DiscountAllow, SaleMode1) VALUES " &
                             "(2030, 'S030', 'Lunch set', 1, 1, 7, 1, 1, '1', 1, 1), (2031, 'X031', 'Cookie', 1, 1, 0, 1, 1, '1', 1, 1)", db.Conn)
        ' The set's price is 120 in mode 1. The amount test's total of 360 comes from it.
        db.DBUtil.sqlExecute("INSERT IGNORE INTO ProductPrice(ProductID, SaleMode, ProductPrice, FromDate, ToDate, MainPrice) VALUES (2030, 1, 120, '2000-01-01', '2099-12-31', 1)", db.Conn)
        ' Two component groups of set 2030. Group 1 "Drink" has RequireAddAmountForProduct 1;
        ' group 2 "Extra" does not. "(2/2) Extra" in the dialog comes from the second.
        db.DBUtil.sqlExecute("INSERT IGNORE INTO PComponentGroup(PGroupID, ProductID, SaleMode, SetGroupNo, SetGroupName, RequireAddAmountForProduct, StartDate) VALUES " &
                             "(2030, 2030, 1, 1, 'Drink', 1, '2000-01-01'), (2031, 2030, 1, 2, 'Extra', 0, '2000-01-01')", db.Conn)
        ' The drink group offers product 1 then product 2 by ButtonOrder. So xcmdProduct1 is
        ' coffee and xcmdProduct2 is tea, as "Coffee, Tea" confirms elsewhere. The extra group
        ' offers only the cookie.
        db.DBUtil.sqlExecute("INSERT IGNORE INTO ProductComponent(PComponentID, PGroupID, ProductID, SaleMode, MaterialID, MaterialAmount, FlexibleProductPrice, FlexibleIncludePrice, ButtonOrder) VALUES " &
                             "(2030, 2030, 2030, 1, 1, 1, 0, 0, 1), (2031, 2030, 2030, 1, 2, 1, 0, 0, 2), (2032, 2031, 2030, 1, 2031, 1, 0, 0, 1)", db.Conn)
        Dim fe As New FrontEnd(db)
        ' The handler for the set dialog is queued before Add, the call that shows it. It picks
        ' the given drink and confirms.
        Dialogs.Answer(Of frmAddFlexibleProduct)(Sub(f)
                                                     Click(f, drinkButton)
                                                     f.xcmdAddFlexibleProduct.PerformClick()
                                                 End Sub)
        ' Adding the set's code opens the set dialog answered above, leaving the set row and its
        ' chosen drink.
        fe.Add("S030")
        Return fe
    End Function

    Private Shared Sub Click(ByVal f As Form, ByVal buttonName As String)
        ' Find searches nested controls. Indexing (0) throws when no control has that name, and
        ' DirectCast throws when the control is not a Button.
        DirectCast(f.Controls.Find(buttonName, True)(0), Button).PerformClick()
    End Sub

    ''' <summary>J13: the amount of a flexible set is changed through its option dialog, with its chosen drink; a plain order is not a set.</summary>
    <Fact>
    Public Sub EditsAmountOfFlexibleSet()
        ' The set holds tea as its drink, so tea's amount is checked along with the set's.
        Dim fe As FrontEnd = AddLunchSet("xcmdProduct2")
        Dim lunch As Data_OrderDetail = OrderOf(fe, 2030)
        fe.Add("C001")
        Dim resultText As String = ""
        ' A plain coffee is not a set, so the edit is refused with a message.
        Assert.False(fe.OrderModule.EditAmountOrDetailOfFlexibleProduct(OrderOf(fe, 1).iOrderID, fe.Trans, resultText))
        Assert.NotEqual("", resultText)

        Dim shownAmount As String = ""
        ' The option dialog chooses to edit the amount. The amount dialog answered next then
        ' opens.
        Dialogs.Answer(Of frmEditFlexibleProductOption)(Sub(f) f.xcmdEditAmount.PerformClick())
        Dialogs.Answer(Of frmChangeProductAmount)(Sub(f)
                                                      ' Records the header and the current amount before
                                                      ' typing 3. This yields "Lunch set 1".
                                                      shownAmount = f.lblHeader.Text & " " & f.txtAmount.Text
                                                      f.txtAmount.Text = "3"
                                                      f.xcmdOk.PerformClick()
                                                  End Sub)
        Assert.True(fe.OrderModule.EditAmountOrDetailOfFlexibleProduct(lunch.iOrderID, fe.Trans, resultText), resultText)
        Assert.Equal("Lunch set 1", shownAmount)
        ' Set and tea rows both move to 3; the drink follows the set.
        Assert.Equal({3D, 3D}, OrderRows(fe, " AND ProductID IN (2030, 2)").Rows.Cast(Of DataRow).Select(Function(r) CDec(r("Amount"))).ToArray())
        Assert.Equal(3D, OrderOf(fe, 2030).fAmount)
        ' Total price follows the set price: 3 × 120 = 360.
        Assert.Equal(360D, OrderOf(fe, 2030).fTotalPrice)
        Assert.Equal(3D, OrderOf(fe, 2).fAmount)
    End Sub

    ''' <summary>J13: the detail of a flexible set is edited: a cookie without a price is added at the price typed in its dialog.</summary>
    <Fact>
    Public Sub EditsDetailOfFlexibleSet()
        ' This set holds coffee, the first list item checked below.
        Dim fe As FrontEnd = AddLunchSet("xcmdProduct1")
        Dim lunch As Data_OrderDetail = OrderOf(fe, 2030)
        Dim resultText As String = ""
        ' An unknown order is refused with "Order Not Found" before any dialog opens.
        Assert.False(fe.OrderModule.EditOrderDetail(9999, fe.Trans, resultText))
        Assert.Equal("Order Not Found", resultText)

        Dim shown As New List(Of String)
        ' The option dialog chooses to edit the detail, which opens the set dialog.
        Dialogs.Answer(Of frmEditFlexibleProductOption)(Sub(f) f.xcmdEditDetail.PerformClick())
        Dialogs.Answer(Of frmAddFlexibleProduct)(Sub(f)
                                                     ' Clicking the unpriced cookie opens a price dialog,
                                                     ' so its handler is queued first. It records the
                                                     ' shown price, then types 15.
                                                     Dialogs.Answer(Of frmInsertProductPrice)(Sub(p)
                                                                                                  shown.Add(p.txtPrice.Text)
                                                                                                  p.txtPrice.Text = "15"
                                                                                                  p.xcmdKeyPadOK.PerformClick()
                                                                                              End Sub)
                                                     ' The first list row's second column names the
                                                     ' current drink, "Coffee".
                                                     shown.Add(f.lvwAddProduct.Items(0).SubItems(1).Text)
                                                     ' Switches to the second group, whose label and
                                                     ' first button are recorded.
                                                     f.xcmdSetGroup2.PerformClick()
                                                     shown.Add(f.lblFlexibleProductGroup.Text)
                                                     shown.Add(f.Controls.Find("xcmdProduct1", True)(0).Text)
                                                     Click(f, "xcmdProduct1")
                                                     f.xcmdAddFlexibleProduct.PerformClick()
                                                 End Sub)
        ' The price dialog opens only on the cookie click, so its "0" is the last entry in shown.
        Assert.True(fe.OrderModule.EditAmountOrDetailOfFlexibleProduct(lunch.iOrderID, fe.Trans, resultText), resultText)
        Assert.Equal({"Coffee", "(2/2) Extra", "Cookie", "0"}, shown.ToArray())
        Dim cookie As DataRow = OrderRows(fe, " AND ProductID = 2031").Rows(0)
        ' The typed 15 goes to RetailPrice while Price stays 0.
        Assert.Equal(15D, CDec(cookie("RetailPrice")))
        Assert.Equal(0D, CDec(cookie("Price")))
        Assert.Equal(1D, CDec(cookie("Amount")))
        ' The new cookie is linked to the set row, making three orders: set, coffee, cookie.
        Assert.Equal(lunch.iOrderID, OrderOf(fe, 2031).iOrderLinkID)
        Assert.Equal(3, fe.Trans.OrderList.Count)
    End Sub

    ''' <summary>J13: editing the detail of a set swaps its drink (the tea is deleted and a coffee chosen) in the set dialog.</summary>
    <Fact>
    Public Sub EditOrderDetailSwapsDrinkOfSet()
        Dim fe As FrontEnd = AddLunchSet("xcmdProduct2")
        Dim lunch As Data_OrderDetail = OrderOf(fe, 2030)
        Dim resultText As String = ""
        Dim buttons As String = ""
        Dialogs.Answer(Of frmAddFlexibleProduct)(Sub(f)
                                                     ' Records the two drink buttons before changing
                                                     ' anything.
                                                     buttons = f.Controls.Find("xcmdProduct1", True)(0).Text & ", " & f.Controls.Find("xcmdProduct2", True)(0).Text
                                                     ' Selects the first list row (the tea), deletes it,
                                                     ' then chooses coffee.
                                                     f.lvwAddProduct.Items(0).Selected = True
                                                     Click(f, "xcmdDeleteProduct")
                                                     Click(f, "xcmdProduct1")
                                                     f.xcmdAddFlexibleProduct.PerformClick()
                                                 End Sub)
        ' EditOrderDetail opens the set dialog directly, without the option dialog of the other
        ' tests.
        Assert.True(fe.OrderModule.EditOrderDetail(lunch.iOrderID, fe.Trans, resultText), resultText)
        Assert.Equal("Coffee, Tea", buttons)
        ' Tea is gone and coffee follows the set, in the table and in memory.
        Assert.Equal({2030, 1}, OrderRows(fe).Rows.Cast(Of DataRow).Select(Function(r) CInt(r("ProductID"))).ToArray())
        Assert.Equal({2030, 1}, fe.Trans.OrderList.Select(Function(o) o.iProductID).ToArray())
        ' The new coffee is linked to the existing set row.
        Assert.Equal(lunch.iOrderID, OrderOf(fe, 1).iOrderLinkID)
    End Sub

    ''' <summary>J20: when orders move, the amount of a flexible set and of its chosen drink follow the new amount.</summary>
    <Fact>
    Public Sub UpdatesAmountOfFlexibleSetWhenMoved()
        Dim fe As FrontEnd = AddLunchSet("xcmdProduct2")
        Dim lunch As Data_OrderDetail = OrderOf(fe, 2030)
        Dim resultText As String = ""
        ' Sets the set's amount to 2, and its tea follows.
        Assert.True(fe.OrderModule.UpdateAmountOfFlexibleProductWhenMoveOrder(fe.Trans.TransactionID, fe.Trans.ComputerID, lunch, 0, Date.Today, 2, 1, resultText), resultText)
        Assert.Equal({2D, 2D}, OrderRows(fe).Rows.Cast(Of DataRow).Select(Function(r) CDec(r("Amount"))).ToArray())
        ' A set asking an amount per set cannot be changed this way.
        db.DBUtil.sqlExecute("UPDATE Products SET RequireAddAmountForProduct = 1 WHERE ProductID = 2030", db.Conn)
        ' The Products change lands in the shared database, so the Finally block resets it for
        ' later tests.
        Try
            ' With the amount flag on, changing to 5 is refused.
            Assert.False(fe.OrderModule.UpdateAmountOfFlexibleProductWhenMoveOrder(fe.Trans.TransactionID, fe.Trans.ComputerID, lunch, 0, Date.Today, 5, 1, resultText))
        Finally
            db.DBUtil.sqlExecute("UPDATE Products SET RequireAddAmountForProduct = 0 WHERE ProductID = 2030", db.Conn)
        End Try
        ' The refused call left the set at 2.
        Assert.Equal(2D, CDec(OrderRows(fe).Rows(0)("Amount")))
    End Sub

    ''' <summary>J7: the transaction comments follow the given list: a comment left out is deleted, a kept one stays listed and is not added twice.</summary>
    <Fact>
    Public Sub TransactionCommentsFollowTheList()
        Dim fe As New FrontEnd(db)
        fe.Add("C001")
        Dim resultText As String = ""
        Dim rush As Data_CommentForOrder = Data_CommentForOrder.NewCommentForOrderProduct(2003, "Rush", 1, 0, 16, 0, 0, 0)
        Dim bag As Data_CommentForOrder = Data_CommentForOrder.NewCommentForOrderProduct(2004, "Bag", 1, 0, 16, 0, 0, 0)
        ' Both transaction comments are stored first.
        Assert.True(fe.OrderModule.AddTransactionComment(New List(Of Data_CommentForOrder) From {rush, bag}, fe.Trans, resultText), resultText)
        Dim stored As New List(Of Data_CommentForOrder)
        Assert.True(fe.OrderModule.GetCurrentCommentTransactionList(fe.Trans, stored, resultText), resultText)
        ' The kept comment is taken from the read-back list, not built anew.
        Dim keep As New List(Of Data_CommentForOrder) From {stored.Single(Function(c) c.iCommentID = 2003)}
        ' Passing only Rush deletes Bag. Rush is not added a second time.
        Assert.True(fe.OrderModule.AddTransactionComment(keep, fe.Trans, resultText), resultText)
        ' The call leaves the passed list empty; the kept entry is removed from it.
        Assert.Empty(keep)
        ' Only the Rush row remains.
        Assert.Equal({2003}, OrderRows(fe, " AND ProductID IN (2003, 2004)").Rows.Cast(Of DataRow).Select(Function(r) CInt(r("ProductID"))).ToArray())
        Assert.True(fe.OrderModule.GetCurrentCommentTransactionList(fe.Trans, stored, resultText), resultText)
        Assert.Equal(2003, stored.Single().iCommentID)
    End Sub

    ''' <summary>
    ''' J14 and J12 with kitchen printing: a printed order is deleted or voided only after a staff authorizes it.
    ''' Cancelled, part of an amount is put back; authorized without cutting stock the part is deleted with its
    ''' history; authorized with stock cut the order stays voided, and deleting all orders keeps it.
    ''' </summary>
    <Fact>
    Public Sub DeletesPrintedOrdersOnlyWhenAuthorized()
        Dim fe As New FrontEnd(db)
        fe.Add("C001")
        fe.Add("T002", 3)
        Dim coffee As Data_OrderDetail = OrderOf(fe, 1)
        Dim tea As Data_OrderDetail = OrderOf(fe, 2)
        Dim resultText As String = "", resultID As Integer
        ' Kitchen printing on, with void option 2. The dialogs below decide what happens to
        ' printed orders.
        FrontUtil.clsUtilData.POSComputerProperty("PrintToKitchen") = 1
        FrontUtil.clsUtilData.POSComputerProperty("PrintVoidOrderOption") = 2
        ' Fills the authorize dialog with a staff code and password and confirms. It is queued
        ' before each authorized call.
        Dim authorize As Action(Of POSAuthorizeAndMessageModule.FormAuthorize) =
            Sub(f)
                f.txtStaffCode.Text = "001"
                f.txtPassword.Text = "1234"
                f.cmdOK.PerformClick()
            End Sub

        ' The first call's authorization is cancelled.
        Dialogs.Answer(Of POSAuthorizeAndMessageModule.FormAuthorize)(Sub(f) f.cmdCancel.PerformClick())
        ' The cancelled call returns False with resultID 99.
        Assert.False(fe.OrderModule.DeleteOrderWithAmountInTransaction(tea.iOrderID, 1, fe.Trans, 1, New Data_POSAuthorize, resultID, resultText))
        Assert.Equal(99, resultID)
        ' Nothing changed: coffee 1, tea 3.
        Assert.Equal({1D, 3D}, OrderRows(fe).Rows.Cast(Of DataRow).Select(Function(r) CDec(r("Amount"))).ToArray())
        Assert.Equal(3D, OrderOf(fe, 2).fAmount)

        Dialogs.Answer(authorize)
        ' Authorized, then No in the message dialog. The summary calls this the case without
        ' cutting stock.
        Dialogs.Answer(Of POSAuthorizeAndMessageModule.FormMessageDialog)(Sub(f) f.cmdNo.PerformClick())
        Assert.True(fe.OrderModule.DeleteOrderWithAmountInTransaction(tea.iOrderID, 1, fe.Trans, 1, New Data_POSAuthorize, resultID, resultText), resultText)
        ' One unit of tea is deleted (3 to 2), leaving one history row.
        Assert.Equal({1D, 2D}, OrderRows(fe).Rows.Cast(Of DataRow).Select(Function(r) CDec(r("Amount"))).ToArray())
        Assert.Equal(2D, OrderOf(fe, 2).fAmount)
        Assert.Equal(1, fe.Rows("SELECT * FROM HistoryOfChangeDetail WHERE TransactionID = " & fe.Trans.TransactionID & " AND ComputerID = 1").Rows.Count)

        Dialogs.Answer(authorize)
        ' Authorized with OK this time, the case where stock is cut.
        Dialogs.Answer(Of POSAuthorizeAndMessageModule.FormMessageDialog)(Sub(f) f.cmdOK.PerformClick())
        Assert.True(fe.OrderModule.DeleteOrderInTransaction({coffee.iOrderID}, fe.Trans, 1, New Data_POSAuthorize, resultID, resultText), resultText)
        ' The coffee row stays with OrderStatusID 4 instead of being deleted.
        Assert.Equal(4, CInt(OrderRows(fe, " AND ProductID = 1").Rows(0)("OrderStatusID")))

        ' Kitchen printing is turned off so the delete-all below is not refused.
        FrontUtil.clsUtilData.POSComputerProperty("PrintToKitchen") = 0
        Assert.True(fe.OrderModule.DeleteAllFastFoodAndRetailOrder(False, fe.Trans, resultText), resultText)
        ' The delete-all removes tea but keeps the status-4 coffee row, while the in-memory list
        ' is emptied.
        Assert.Equal({1}, OrderRows(fe).Rows.Cast(Of DataRow).Select(Function(r) CInt(r("ProductID"))).ToArray())
        Assert.Empty(fe.Trans.OrderList)
    End Sub

    ''' <summary>J13 with kitchen printing: a printed order's amount is refused when the shop forbids it, and asked again and authorized when the shop says so.</summary>
    <Fact>
    Public Sub PrintedOrderAmountIsRefusedOrConfirmed()
        Dim fe As New FrontEnd(db)
        fe.Add("C001")
        fe.Add("T002")
        Dim coffee As Data_OrderDetail = OrderOf(fe, 1)
        Dim resultText As String = ""
        FrontUtil.clsUtilData.POSComputerProperty("PrintToKitchen") = 1
        ' AllowEditPrintedOrder 0 with kitchen printing on refuses the amount change with a
        ' message.
        FrontUtil.clsUtilData.POSShopProperty("AllowEditPrintedOrder") = 0
        Assert.False(fe.OrderModule.EditOrderAmount(coffee.iOrderID, 1, fe.Trans, resultText))
        Assert.NotEqual("", resultText)

        ' With value 2 the amount dialog opens and an authorize dialog is answered inside it.
        FrontUtil.clsUtilData.POSShopProperty("AllowEditPrintedOrder") = 2
        Dialogs.Answer(Of frmChangeProductAmount)(Sub(f)
                                                      Dialogs.Answer(Of POSAuthorizeAndMessageModule.FormAuthorize)(Sub(a) a.cmdOK.PerformClick())
                                                      ' The typed 4 replaces the step of 1; otherwise 1 +
                                                      ' 1 would give 2.
                                                      f.txtAmount.Text = "4"
                                                      f.xcmdOk.PerformClick()
                                                  End Sub)
        Assert.True(fe.OrderModule.EditOrderAmount(coffee.iOrderID, 1, fe.Trans, resultText), resultText)
        Assert.Equal(4D, CDec(OrderRows(fe, " AND ProductID = 1").Rows(0)("Amount")))
        Assert.Equal(4D, OrderOf(fe, 1).fAmount)
        Dim history As DataTable = fe.Rows("SELECT * FROM HistoryOfChangeDetail WHERE TransactionID = " & fe.Trans.TransactionID & " AND ComputerID = 1")
        ' The authorized change leaves one history row.
        Assert.Equal(1, history.Rows.Count)
    End Sub

    ''' <summary>J24: a comment moves with its order to the new sale mode; a printed order is refused when the shop forbids editing it.</summary>
    <Fact>
    Public Sub SaleModeChangeTakesCommentsAndRefusesPrintedOrders()
        Dim fe As New FrontEnd(db)
        fe.Add("J010")
        Dim juice As Data_OrderDetail = OrderOf(fe, 2010)
        Dim resultText As String = ""
        ' Adds a priced comment to the juice, which must move with it.
        Assert.True(fe.OrderModule.AddCommentToOrder(juice, New List(Of Data_CommentForOrder) From {Data_CommentForOrder.NewCommentForOrderProduct(2002, "Extra shot", 1, 10, 15, 0, 0, 1)}, "", fe.Trans, resultText), resultText)
        FrontUtil.clsUtilData.POSShopProperty("AllowEditPrintedOrder") = 0
        ' With AllowEditPrintedOrder 0 the change is refused, and the message quotes the juice's
        ' name.
        Assert.False(fe.OrderModule.ChangeOrderSaleModeInTransaction({juice.iOrderID}, 2, fe.Trans, resultText))
        Assert.Contains("'Juice'", resultText)
        FrontUtil.clsUtilData.POSShopProperty("AllowEditPrintedOrder") = 1

        ' Choosing the comment moves its order too.
        Assert.True(fe.OrderModule.ChangeOrderSaleModeInTransaction({OrderOf(fe, 2002).iOrderID}, 2, fe.Trans, resultText), resultText)
        ' Choosing only the comment moves both it and the juice to mode 2.
        Assert.Equal({2, 2}, OrderRows(fe).Rows.Cast(Of DataRow).Select(Function(r) CInt(r("SaleMode"))).ToArray())
        ' The juice takes its mode 2 price of 45.
        Assert.Equal(45D, OrderOf(fe, 2010).fPricePerUnit)
    End Sub

    ''' <summary>J30: a seat given to the drink of a set is given to the whole set.</summary>
    <Fact>
    Public Sub SeatOfSetDrinkGoesToWholeSet()
        ' The set's drink is coffee; tea is added as a separate order.
        Dim fe As FrontEnd = AddLunchSet("xcmdProduct1")
        fe.Add("T002")
        Dim resultText As String = "", resultID As Integer
        ' The seat is given to the coffee inside the set.
        Assert.True(fe.OrderModule.SetSeatNoToOrderDetail(2001, {OrderOf(fe, 1).iOrderID}, fe.Trans, resultID, resultText), resultText)
        ' Rows in order set, coffee, tea: the seat reaches the set row too, but not the separate
        ' tea.
        Assert.Equal({2001, 2001, 0}, OrderRows(fe).Rows.Cast(Of DataRow).Select(Function(r) CInt(r("StaffID"))).ToArray())
        Assert.Equal(2001, OrderOf(fe, 2030).iSeatID)
        Assert.Equal(0, OrderOf(fe, 2).iSeatID)
    End Sub

    ''' <summary>J13 when each unit is its own row: a raised amount adds rows of one unit, each in the list; a lowered one changes the row.</summary>
    <Fact>
    Public Sub RaisedAmountAddsRowsOfOneUnit()
        Dim fe As New FrontEnd(db)
        ' Coffee starts as one row of 2.
        fe.Add("C001", 2)
        Dim coffee As Data_OrderDetail = OrderOf(fe, 1)
        Dim resultText As String = ""
        ' A static setting that Dispose does not reset, so the Finally block restores
        ' NotAddNewRow.
        FrontUtil.clsUtilData.POSAmountWhenAddOrderType = FrontUtil.clsUtilData.AddAmountOrderType.k1Amount1Unit
        Try
            Assert.True(fe.OrderModule.EditOrderAmount(coffee.iOrderID, 2, fe.Trans, resultText), resultText)
            ' +2 leaves the original row at 2 and adds two rows of 1.
            Assert.Equal({2D, 1D, 1D}, OrderRows(fe).Rows.Cast(Of DataRow).Select(Function(r) CDec(r("Amount"))).ToArray())
            ' Each new row is also in the list: 3 orders.
            Assert.Equal(3, fe.Trans.OrderList.Count)
            ' -1 lowers the original row from 2 to 1 instead of removing a row.
            Assert.True(fe.OrderModule.EditOrderAmount(coffee.iOrderID, -1, fe.Trans, resultText), resultText)
            Assert.Equal({1D, 1D, 1D}, OrderRows(fe).Rows.Cast(Of DataRow).Select(Function(r) CDec(r("Amount"))).ToArray())
        Finally
            FrontUtil.clsUtilData.POSAmountWhenAddOrderType = FrontUtil.clsUtilData.AddAmountOrderType.NotAddNewRow
        End Try
    End Sub

    ''' <summary>J20: copying part of a flexible set copies its drink with the same share, linked to the new set row.</summary>
    <Fact>
    Public Sub CopiesFlexibleSetWithItsDrink()
        Dim source As FrontEnd = AddLunchSet("xcmdProduct2")
        Dim lunch As Data_OrderDetail = OrderOf(source, 2030)
        Dim resultText As String = "", newIDs As String = ""
        ' The source set and its tea are set to 2 first.
        Assert.True(source.OrderModule.UpdateAmountOfFlexibleProductWhenMoveOrder(source.Trans.TransactionID, 1, lunch, 0, Date.Today, 2, 1, resultText), resultText)
        Dim fe As New FrontEnd(db)
        ' Copying 1 of the 2 sets copies the tea with the same share.
        Assert.True(fe.OrderModule.CopyOrderToNewOrderDetailFront(source.Trans.TransactionID, 1, lunch.iOrderID, 0, fe.Trans.TransactionID, 1, 0, 2030, 7, 1, 1, 1, Date.Now, Date.Today, 0, "", newIDs, resultText), resultText)
        Dim rows As DataTable = OrderRows(fe)
        Assert.Equal({2030, 2}, rows.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("ProductID"))).ToArray())
        ' Both copied rows have amount 1.
        Assert.Equal({1D, 1D}, rows.Rows.Cast(Of DataRow).Select(Function(r) CDec(r("Amount"))).ToArray())
        ' newIDs lists both new IDs in row order, joined by ", ".
        Assert.Equal(String.Join(", ", rows.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("OrderDetailID")))), newIDs)
        Dim link As DataTable = fe.Rows("SELECT * FROM OrderProductSetLinkDetailFront WHERE TransactionID = " & fe.Trans.TransactionID & " AND ComputerID = 1")
        ' The one link row ties the copied tea to the new set row.
        Assert.Equal(CInt(rows.Rows(1)("OrderDetailID")), CInt(link.Rows.Cast(Of DataRow).Single()("OrderDetailID")))
        Assert.Equal(CInt(rows.Rows(0)("OrderDetailID")), CInt(link.Rows(0)("OrderLinkID")))
    End Sub

    ''' <summary>J14: deleting a set deletes its chosen drink, and deleting an order deletes its comments.</summary>
    <Fact>
    Public Sub DeletingOrderTakesItsSetRowsAndComments()
        ' A set with tea plus a separate juice that gets a priced comment.
        Dim fe As FrontEnd = AddLunchSet("xcmdProduct2")
        fe.Add("J010")
        Dim resultText As String = ""
        Assert.True(fe.OrderModule.AddCommentToOrder(OrderOf(fe, 2010), New List(Of Data_CommentForOrder) From {Data_CommentForOrder.NewCommentForOrderProduct(2002, "Extra shot", 1, 10, 15, 0, 0, 1)}, "", fe.Trans, resultText), resultText)
        ' Deletes the set and the juice by their own IDs only.
        Assert.True(fe.OrderModule.DeleteOrderInTransaction({OrderOf(fe, 2030).iOrderID, OrderOf(fe, 2010).iOrderID}, fe.Trans, 1, resultText), resultText)
        Assert.Equal(0, OrderRows(fe).Rows.Count)
        ' No comment links or set links remain, and every row and list entry is gone.
        Assert.Equal(0, fe.Rows("SELECT * FROM OrderCommentLinkFront WHERE TransactionID = " & fe.Trans.TransactionID & " AND ComputerID = 1").Rows.Count)
        Assert.Equal(0, fe.Rows("SELECT * FROM OrderProductSetLinkDetailFront WHERE TransactionID = " & fe.Trans.TransactionID & " AND ComputerID = 1").Rows.Count)
        Assert.Empty(fe.Trans.OrderList)
    End Sub
End Class
