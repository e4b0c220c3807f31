Imports POSTypeClass
Imports POSAuthorizeAndMessageModule

''' <summary>J16 return products, J28 buffet extent fee, J29 other income and J33 buffet order links, through POSManageOrderModule.</summary>
<Collection("Database")>
Public Class ReturnBuffetIncomeJobsTests
    Implements IDisposable
    ''' <summary>
    ''' Shared database of the "Database" collection, handed by xUnit to the new instance made for
    ''' each test; the seed rows and the income types below are written into it.
    ''' </summary>
    Private ReadOnly db As TestDatabase

    ''' <summary>
    ''' Runs before every test, so the product seed has to cope with a database that already holds
    ''' it.
    ''' </summary>
    Public Sub New(ByVal database As TestDatabase)
        db = database
        ' Product 6001 stands for the whole seed: if it is there, every row below was written by
        ' an earlier test, and running the inserts again would write them twice.
        If db.DBUtil.List("SELECT ProductID FROM Products WHERE ProductID = 6001", db.Conn).Rows.Count > 0 Then Return
        ' Buffet products (product types 1 and 5) with their extent fee products: the adult buffet's fee (20 for every
        ' 15 minutes or part of it) has a price, the kid buffet's fee (every full 30 minutes) has none. Wine: VAT on top.
        ' Free salad in the buffet's department (linked to the buffet), free water in another one.
        db.DBUtil.sqlExecute("INSERT INTO ProductDept(ProductDeptID, ProductGroupID, ProductDeptCode, ProductDeptName) VALUES (6001, 1, 'D6001', 'Buffet food')", db.Conn)
        ' Only department 6001 is linked to buffet 6001, so Free Salad (department 6001) becomes
        ' the buffet's free order while Free Water (department 1) stays a normal order, as the
        ' link tests assert.
        db.DBUtil.sqlExecute("INSERT INTO BuffetProductDeptForLinkSetting(ProductBuffetID, ProductDeptID) VALUES (6001, 6001)", db.Conn)
        ' Read against the column list: the buffets have product types 1 and 5, the two fee
        ' products type 0 and no printer, Wine alone has VATType 2, and the 6001 in Free Salad's
        ' row is its department.
        db.DBUtil.sqlExecute("INSERT INTO Products(ProductID, ProductCode, ProductName, ProductDeptID, ProductTypeID, ProductSet, VATType, HasServiceCharge, PrinterID, DiscountAllow, SaleMode1) VALUES " &
                             "(6001, 'BF01', 'Buffet Adult', 1, 1, 0, 1, 1, '1', 1, 1), (6002, 'EX01', 'Adult Extent Fee', 1, 0, 0, 1, 1, '', 1, 1), " &
                             "(6003, 'BF02', 'Buffet Kid', 1, 5, 0, 1, 1, '1', 1, 1), (6004, 'EX02', 'Kid Extent Fee', 1, 0, 0, 1, 1, '', 1, 1), " &
                             "(6005, 'WN01', 'Wine', 1, 2, 0, 2, 1, '', 1, 1), (6006, 'FR01', 'Free Salad', 6001, 1, 0, 1, 1, '', 1, 1), (6007, 'FR02', 'Free Water', 1, 2, 0, 1, 1, '', 1, 1)", db.Conn)
        ' Kid Extent Fee 6004 gets no price row, which is why its fee dialog asks for a price; the
        ' free products are priced 0 and the date range covers any run of the tests.
        db.DBUtil.sqlExecute("INSERT INTO ProductPrice(ProductID, SaleMode, ProductPrice, FromDate, ToDate, MainPrice) VALUES " &
                             "(6001, 1, 299, '2000-01-01', '2099-12-31', 1), (6002, 1, 20, '2000-01-01', '2099-12-31', 1), (6003, 1, 199, '2000-01-01', '2099-12-31', 1), " &
                             "(6005, 1, 100, '2000-01-01', '2099-12-31', 1), (6006, 1, 0, '2000-01-01', '2099-12-31', 1), (6007, 1, 0, '2000-01-01', '2099-12-31', 1)", db.Conn)
        ' ExtentProductID ties each buffet to its fee product, and ExtentTimeRoundUp is what tells
        ' the two fee rules apart: 1 for the adult fee, 0 for the kid fee.
        db.DBUtil.sqlExecute("INSERT INTO ProductBuffetSetting(ProductBuffetID, BuffetTime, ExtentProductID, ExtentTimeEvery, ExtentTimeRoundUp) VALUES (6001, 60, 6002, 15, 1), (6003, 60, 6004, 30, 0)", db.Conn)
    End Sub

    ''' <summary>The session loads the other income types when it is made: a test adds its types first.</summary>
    Private Sub AddIncomeTypes(ByVal values As String)
        ' Callers pass whole row tuples in the column order listed here, with IDs kept in 6000 to
        ' 6999 so that Dispose removes them.
        db.DBUtil.sqlExecute("INSERT INTO OtherIncomeType(IncomeTypeID, ShopID, IncomeCode, IncomeName, DisplayName, IsDefaultIncome, ForPayTypeID, SaleMode, " &
                             "AmountOrPercent, IncomeAmount, VATType, IncomeOrdering, Activated) VALUES " & values, db.Conn)
    End Sub

    ''' <summary>The other income types of a test go with it, so that no other session charges them.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' xUnit disposes each test's instance after the test, so every test starts with no income
        ' types in this range; the seeded products stay.
        db.DBUtil.sqlExecute("DELETE FROM OtherIncomeType WHERE IncomeTypeID BETWEEN 6000 AND 6999", db.Conn)
    End Sub

    ''' <summary>
    ''' Flattens a grid into one string for a single assert: rows are joined by ";" and each row's
    ''' cells by ",", from the second cell on, e.g. "Packing,2,21.40,…;Corkage,2,200.00,…".
    ''' </summary>
    Private Shared Function Cells(ByVal table As XPTable.Models.Table) As String
        Return String.Join(";", table.TableModel.Rows.Cast(Of XPTable.Models.Row).Select(Function(r) String.Join(",", r.Cells.Cast(Of XPTable.Models.Cell).Skip(1).Select(Function(c) c.Text))))
    End Function

    ''' <summary>
    ''' Orders three coffees and two teas, then returns two coffees through the dialog after an
    ''' attempt to return four is refused.
    ''' </summary>
    <Fact>
    Public Sub ReturnProductReturnsTheChosenAmountAsANegativeOrder()
        Dim fe As New FrontEnd(db)
        fe.Add("C001", 3)
        fe.Add("T002", 2)
        Dim shown As String = ""
        Dim message As String = ""
        Dialogs.Answer(Of frmReturnOrder)(
            Sub(f)
                ' Read before any click: one button per order line showing its amount, and the
                ' third button disabled since there are only two lines.
                shown = f.cmdReturnOrder1.Text & "|" & f.cmdReturnOrder2.Text & "|" & f.cmdReturnOrder3.Enabled
                ' More than the coffee's amount is refused with a message.
                f.cmdReturnOrder1.PerformClick()
                ' Four is more than the three coffees ordered, so the update that follows is
                ' expected to open the message dialog answered just below.
                f.txtReturnAmount.Text = "4"
                Dialogs.Answer(Of FormMessageDialog)(Sub(m)
                                                        message = m.lblMessage.Text
                                                        m.cmdOK.PerformClick()
                                                    End Sub)
                ' The refused update comes first; then 2 is accepted and submitted.
                f.xcmdUpdateReturnProduct.PerformClick()
                f.txtReturnAmount.Text = "2"
                f.xcmdUpdateReturnProduct.PerformClick()
                f.xcmdSubmitReturnProduct.PerformClick()
            End Sub)
        Dim resultText As String = Nothing
        ' The dialog answers registered above run inside this call, which is why the captured
        ' texts are only checked after it.
        Assert.True(fe.OrderModule.ReturnProduct(fe.Trans, 1, resultText), resultText)
        Assert.Equal("Coffee (3)|Tea (2)|False", shown)
        Assert.NotEqual("", message)
        ' The return is a row of its own with a negative amount, not a change to the coffee row,
        ' which is why the order list grows to three.
        Dim returned As DataTable = fe.Rows("SELECT ProductID, Amount, SubRoomID FROM OrderDetailFront WHERE Amount < 0 AND TransactionID = " & fe.Trans.TransactionID)
        Assert.Equal(1, returned.Rows.Count)
        Assert.Equal(1, CInt(returned.Rows(0)("ProductID")))
        Assert.Equal(-2D, CDec(returned.Rows(0)("Amount")))
        Assert.Equal(1, CInt(returned.Rows(0)("SubRoomID")))
        Assert.Equal(3, fe.Trans.OrderList.Count)
        ' 3 coffees at 50 and 2 teas making 71, less the 2 returned coffees: 150 + 71 − 100 = 121.
        Assert.Equal(121D, fe.Trans.TransactionSummary.fGrandTotalPrice)
    End Sub

    ''' <summary>A saved return shows again with what is left; more of it edits its row, Clear All deletes it.</summary>
    <Fact>
    Public Sub ReturnProductEditsAndDeletesASavedReturn()
        Dim fe As New FrontEnd(db)
        fe.Add("C001", 3)
        Dim resultText As String = Nothing
        Dim shown As New List(Of String)
        ' Shared answer for the first two rounds: records the coffee button and the saved-return
        ' grid, then returns the given amount; after one of three is returned the grid row reads
        ' Coffee,1,2.
        Dim returnCoffee As Action(Of frmReturnOrder, String) =
            Sub(f, amount)
                shown.Add(f.cmdReturnOrder1.Text & "|" & String.Join(";", f.xptDisplayReturnOrder.TableModel.Rows.Cast(Of XPTable.Models.Row).Select(Function(r) r.Cells(1).Text & "," & r.Cells(2).Text & "," & r.Cells(3).Text)))
                f.cmdReturnOrder1.PerformClick()
                f.txtReturnAmount.Text = amount
                f.xcmdUpdateReturnProduct.PerformClick()
                f.xcmdSubmitReturnProduct.PerformClick()
            End Sub
        ' First round: the grid is still empty and one coffee is returned.
        Dialogs.Answer(Of frmReturnOrder)(Sub(f) returnCoffee(f, "1"))
        Assert.True(fe.OrderModule.ReturnProduct(fe.Trans, 1, resultText), resultText)
        ' Second round: the saved return shows with 2 left, and one more is added to it.
        Dialogs.Answer(Of frmReturnOrder)(Sub(f) returnCoffee(f, "1"))
        Assert.True(fe.OrderModule.ReturnProduct(fe.Trans, 1, resultText), resultText)
        Dim sql As String = "SELECT Amount FROM OrderDetailFront WHERE Amount < 0 AND TransactionID = " & fe.Trans.TransactionID
        ' A single row of −2: the second return edits the saved row instead of adding another.
        Assert.Equal(-2D, CDec(fe.Rows(sql).Rows.Cast(Of DataRow).Single()("Amount")))

        Dialogs.Answer(Of frmReturnOrder)(
            Sub(f)
                shown.Add(f.cmdReturnOrder1.Text)
                ' Clear All gives the coffee back its full 3 before submit, and the submit deletes
                ' the saved row.
                f.xcmdRemoveAllReturnProduct.PerformClick()
                shown.Add(f.cmdReturnOrder1.Text)
                f.xcmdSubmitReturnProduct.PerformClick()
            End Sub)
        Assert.True(fe.OrderModule.ReturnProduct(fe.Trans, 1, resultText), resultText)
        Assert.Equal(0, fe.Rows(sql).Rows.Count)
        Assert.Equal({"Coffee (3)|", "Coffee (2)|Coffee,1,2", "Coffee (1)", "Coffee (3)"}, shown.ToArray())
        ' With the return deleted, the total is back to three coffees at 50.
        Assert.Equal(150D, fe.Trans.TransactionSummary.fGrandTotalPrice)
    End Sub

    <Fact>
    Public Sub BuffetExtentFeeAddsTheFeeForTheTimeOver()
        Dim fe As New FrontEnd(db)
        fe.Add("BF01", 2)
        fe.Add("C001")
        ' 100 minutes after it began, a 60-minute buffet is 40 minutes over: 3 blocks of 15 minutes (rounded up) for each of 2.
        fe.Trans.BeginTime = Date.Now.AddMinutes(-100.5)
        Dim resultText As String = Nothing
        ' Cancel in the fee dialog makes the call return False and orders no fee.
        Dialogs.Answer(Of frmAddBuffetExtentProduct)(Sub(f) f.xcmdCancel.PerformClick())
        Assert.False(fe.OrderModule.Buffet_SetEndTimeAndCalculateExtentFee(fe.Trans, 60, resultText))
        Dim feeSql As String = "SELECT Amount, Price FROM OrderDetailFront WHERE ProductID = 6002 AND TransactionID = " & fe.Trans.TransactionID
        Assert.Equal(0, fe.Rows(feeSql).Rows.Count)

        Dim shown As String = ""
        Dialogs.Answer(Of frmAddBuffetExtentProduct)(
            Sub(f)
                ' The grid reads buffet, fee product, 6 units, unit price 20 and line total 120,
                ' with the same total in the box.
                shown = Cells(f.xptExtentProduct) & "|" & f.txtTotalPrice.Text
                f.xcmdSubmitBuffetExtentOrder.PerformClick()
            End Sub)
        Assert.True(fe.OrderModule.Buffet_SetEndTimeAndCalculateExtentFee(fe.Trans, 60, resultText), resultText)
        Assert.Equal("Buffet Adult,Adult Extent Fee,6,20.00,120.00|120.00", shown)
        Dim fee As DataRow = fe.Rows(feeSql).Rows.Cast(Of DataRow).Single()
        Assert.Equal(6D, CDec(fee("Amount")))
        Assert.Equal(20D, CDec(fee("Price")))
        ' 2 × 299 for the buffets, 50 for the coffee and 120 for the fee: 768.
        Assert.Equal(768D, fe.Trans.TransactionSummary.fGrandTotalPrice)
        ' Submitting the fee also stores the transaction's end time.
        Assert.False(IsDBNull(fe.Rows("SELECT EndTime FROM OrderTransactionFront WHERE TransactionID = " & fe.Trans.TransactionID).Rows(0)("EndTime")))
    End Sub

    ''' <summary>A fee product without a price asks for it; an ordered fee above what is due is taken back.</summary>
    <Fact>
    Public Sub BuffetExtentFeeAsksForAMissingPriceAndTakesBackTooMuch()
        Dim fe As New FrontEnd(db)
        fe.Add("BF02", 3)
        Dim shown As String = ""
        ' Answers the fee dialog and, inside it, the price dialog that the priceless fee product
        ' opens, with 15; the grid is read after the submit.
        Dim answerWithPrice As Action =
            Sub()
                Dialogs.Answer(Of frmAddBuffetExtentProduct)(
                    Sub(f)
                        Dialogs.Answer(Of frmInsertProductPrice)(Sub(p)
                                                                     p.txtPrice.Text = "15"
                                                                     p.xcmdKeyPadOK.PerformClick()
                                                                 End Sub)
                        f.xcmdSubmitBuffetExtentOrder.PerformClick()
                        shown = Cells(f.xptExtentProduct) & "|" & f.txtTotalPrice.Text
                    End Sub)
            End Sub
        ' 70 minutes over: 2 full blocks of 30 minutes for each of 3.
        fe.Trans.BeginTime = Date.Now.AddMinutes(-130.5)
        ' 70.5 minutes over: floor(70.5 / 30) = 2 blocks per kid, 6 units at 15 = 90.
        answerWithPrice()
        Dim resultText As String = Nothing
        Assert.True(fe.OrderModule.Buffet_SetEndTimeAndCalculateExtentFee(fe.Trans, 60, resultText), resultText)
        Assert.Equal("Buffet Kid,Kid Extent Fee,6,15.00,90.00|90.00", shown)
        Dim feeSql As String = "SELECT Amount, Price FROM OrderDetailFront WHERE ProductID = 6004 AND TransactionID = " & fe.Trans.TransactionID
        Dim fee As DataRow = fe.Rows(feeSql).Rows.Cast(Of DataRow).Single()
        Assert.Equal(6D, CDec(fee("Amount")))
        Assert.Equal(15D, CDec(fee("Price")))

        ' Begun later (40 minutes over), only 3 are due: the 6 ordered become 3.
        fe.Trans.BeginTime = Date.Now.AddMinutes(-100.5)
        ' Second round at 40.5 minutes over: floor(40.5 / 30) = 1 per kid, 3 in all, so the fee
        ' line already holding 6 is cut to 3 rather than a new line added.
        answerWithPrice()
        Assert.True(fe.OrderModule.Buffet_SetEndTimeAndCalculateExtentFee(fe.Trans, 60, resultText), resultText)
        Assert.Equal(3D, CDec(fe.Rows(feeSql).Rows.Cast(Of DataRow).Single()("Amount")))
        ' 597 for three kid buffets plus 45 for three fees at 15: 642.
        Assert.Equal(3 * 199D + 3 * 15D, fe.Trans.TransactionSummary.fGrandTotalPrice)
    End Sub

    <Fact>
    Public Sub ManualOtherIncomeDialogAddsAndDeletesIncome()
        ' Corkage 100 with VAT in it, packing 10 with VAT on top; the default and the payment types are not offered.
        AddIncomeTypes("(6001, 1, 'CK', 'Corkage', 'Corkage', 0, 0, 0, 0, 100, 1, 1, 1), (6002, 1, 'PK', 'Packing', 'Packing', 0, 0, 0, 0, 10, 2, 2, 1), " &
                       "(6003, 1, 'CF', 'Card fee', 'Card fee', 0, 2, 0, 0, 20, 0, 3, 1), (6004, 0, 'OT', 'Other shop', 'Other shop', 0, 0, 2, 0, 5, 0, 4, 1)")
        Dim fe As New FrontEnd(db)
        fe.Add("C001")
        fe.Add("T002")
        Dim shown As New List(Of String)
        Dialogs.Answer(Of frmAddManualOtherIncome)(
            Sub(f)
                ' Only Corkage and Packing get buttons, in their IncomeOrdering; the disabled
                ' third button shows nothing else is offered.
                shown.Add(f.cmdOtherIncome1.Text & "," & f.cmdOtherIncome2.Text & "," & f.cmdOtherIncome3.Enabled)
                ' A quantity that is not a number counts as 1.
                f.txtAddAmount.Text = "x"
                ' Packing is added once with the non-number quantity.
                f.cmdOtherIncome2.PerformClick()
                f.txtAddAmount.Text = "2"
                ' With 2 in the box, Corkage gets 2, and the second Packing click leaves Packing
                ' at 2, not 1 + 2.
                f.cmdOtherIncome1.PerformClick()
                f.cmdOtherIncome2.PerformClick()
                shown.Add(Cells(f.xptDisplayOtherIncomeDetail) & "|" & f.txtOtherIncomeTotalPrice.Text)
                f.cmdClose.PerformClick()
            End Sub)
        Dim hasUpdate As Boolean
        Dim resultText As String = Nothing
        Assert.True(fe.OrderModule.OtherIncome_AddEditManualOtherIncome(fe.Trans, hasUpdate, resultText), resultText)
        ' hasUpdate reports that the dialog changed the transaction's income.
        Assert.True(hasUpdate)
        ' Packing: 2 × 10 with 7 % on top = 21.40; Corkage: 2 × 100 with VAT inside = 200.00;
        ' together 221.40. The grid keeps the order in which the incomes were added.
        Assert.Equal({"Corkage,Packing,False", "Packing,2,21.40,ลบ;Corkage,2,200.00,ลบ|221.40"}, shown.ToArray())
        Dim rows As DataTable = fe.Rows("SELECT IncomeTypeID, IncomeAmount, Income, IncomeVAT FROM OrderTransactionOtherIncomeDetailFront WHERE TransactionID = " & fe.Trans.TransactionID & " ORDER BY IncomeDetailID")
        ' Stored Income is net of VAT: Packing 20 with 1.4; Corkage 200 / 1.07 = 186.92 with
        ' 13.08.
        Assert.Equal({"6002:2:20:1.4", "6001:2:186.92:13.08"}, rows.Rows.Cast(Of DataRow).Select(Function(r) $"{r(0)}:{CDec(r(1)):0.##}:{CDec(r(2)):0.##}:{CDec(r(3)):0.##}").ToArray())
        ' The summary keeps the net incomes (20 + 186.92) and their VAT (1.4 + 13.08) apart; the
        ' grand total takes both, 85.5 for coffee and tea plus 221.4.
        Assert.Equal(206.92D, fe.Trans.TransactionSummary.fOtherIncomeSummary)
        Assert.Equal(14.48D, fe.Trans.TransactionSummary.fOtherIncomeSummaryVAT)
        Assert.Equal(85.5D + 221.4D, fe.Trans.TransactionSummary.fGrandTotalPrice)
        Dim saved As DataRow = fe.Rows("SELECT * FROM OrderTransactionFront WHERE TransactionID = " & fe.Trans.TransactionID).Rows(0)
        ' The net income is saved on the transaction row as well.
        Assert.Equal(206.92D, CDec(saved("OtherIncome")))

        ' Deleted again: nothing is left of the manual income.
        Dialogs.Answer(Of frmAddManualOtherIncome)(
            Sub(f)
                ' Column 4 is the grid's last column; two clicks on the first row leave the grid
                ' empty, so each click removes one row.
                Dialogs.ClickCell(f.xptDisplayOtherIncomeDetail, 0, 4)
                Dialogs.ClickCell(f.xptDisplayOtherIncomeDetail, 0, 4)
                shown.Add(Cells(f.xptDisplayOtherIncomeDetail) & "|" & f.txtOtherIncomeTotalPrice.Text)
                f.cmdClose.PerformClick()
            End Sub)
        Assert.True(fe.OrderModule.OtherIncome_AddEditManualOtherIncome(fe.Trans, hasUpdate, resultText), resultText)
        Assert.Equal("|0.00", shown.Last())
        Assert.Equal(0, fe.Rows("SELECT * FROM OrderTransactionOtherIncomeDetailFront WHERE TransactionID = " & fe.Trans.TransactionID).Rows.Count)
        Assert.Equal(85.5D, fe.Trans.TransactionSummary.fGrandTotalPrice)
    End Sub

    <Fact>
    Public Sub OtherIncomeForPaymentAddsTheNewIncomeOfThePayment()
        ' The card fee is a payment income type (ForPayTypeID 2) with VAT on top.
        AddIncomeTypes("(6003, 1, 'CF', 'Card fee', 'Card fee', 0, 2, 0, 0, 20, 2, 3, 1)")
        Dim fe As New FrontEnd(db)
        fe.Add("C001")
        fe.Add("T002")
        Dim resultText As String = Nothing
        ' Nothing new (no income of ID -1) writes nothing.
        Assert.True(fe.OrderModule.OtherIncome_AddOtherIncomeForPayment(fe.Trans, resultText), resultText)
        ' The stored row shows these arguments as an income of 20, a VAT of 1.4 and the note
        ' "card".
        fe.Trans.OtherIncomeList.Add(Data_OtherIncome.NewOtherIncome(-1, 6003, "CF", "Card fee", "Card fee", 1, 20, 1.4D, 2, "card", 0, True, 0, 1, 0, Nothing))
        Assert.True(fe.OrderModule.OtherIncome_AddOtherIncomeForPayment(fe.Trans, resultText), resultText)
        ' Once written, the income takes its detail ID, 1 here, so it no longer counts as new.
        Assert.Equal(1, fe.Trans.OtherIncomeList(0).IncomeID)
        Dim row As DataRow = fe.Rows("SELECT * FROM OrderTransactionOtherIncomeDetailFront WHERE TransactionID = " & fe.Trans.TransactionID).Rows.Cast(Of DataRow).Single()
        Assert.Equal("6003:20:1.4:card", $"{row("IncomeTypeID")}:{CDec(row("Income")):0.##}:{CDec(row("IncomeVAT")):0.##}:{row("IncomeNote")}")
        ' 85.5 for coffee and tea plus the fee of 20 with 1.4 VAT.
        Assert.Equal(85.5D + 21.4D, fe.Trans.TransactionSummary.fGrandTotalPrice)
        ' Third call: the income now has ID 1, so no second row is written.
        Assert.True(fe.OrderModule.OtherIncome_AddOtherIncomeForPayment(fe.Trans, resultText), resultText)
        Assert.Equal(1, fe.Rows("SELECT * FROM OrderTransactionOtherIncomeDetailFront WHERE TransactionID = " & fe.Trans.TransactionID).Rows.Count)
    End Sub

    <Fact>
    Public Sub OtherIncomeFromListReplacesTheManualIncome()
        AddIncomeTypes("(6001, 1, 'CK', 'Corkage', 'Corkage', 0, 0, 0, 0, 100, 1, 1, 1), (6002, 1, 'PK', 'Packing', 'Packing', 0, 0, 0, 0, 10, 2, 2, 1), " &
                       "(6005, 1, 'RF', 'Refund', 'Refund', 0, 0, 0, 0, -1, 0, 5, 1)")
        Dim fe As New FrontEnd(db)
        fe.Add("C001")
        Dim resultText As String = Nothing
        ' Three entries: Packing with amount 0, type 6999 that is not in OtherIncomeType, and the
        ' Refund type with its own price of −30 in place of its configured −1.
        Dim list As New List(Of Data_AddEditOtherIncome) From {
            New Data_AddEditOtherIncome With {.IncomeTypeID = 6002, .IncomeAmount = 0},
            New Data_AddEditOtherIncome With {.IncomeTypeID = 6999, .IncomeAmount = 1},
            New Data_AddEditOtherIncome With {.IncomeTypeID = 6005, .IncomeAmount = 1, .IncomePrice = -30}}
        Assert.True(fe.OrderModule.OtherIncome_AddOrUpdateOtherIncomeFromList(fe.Trans, list, resultText), resultText)
        Dim sql As String = "SELECT IncomeTypeID, IncomeAmount, Income FROM OrderTransactionOtherIncomeDetailFront WHERE TransactionID = " & fe.Trans.TransactionID & " ORDER BY IncomeDetailID"
        ' Amount 0 is stored as 1, the unknown type is skipped, and the refund keeps the −30
        ' given.
        Assert.Equal({"6002:1:10", "6005:1:-30"}, fe.Rows(sql).Rows.Cast(Of DataRow).Select(Function(r) $"{r(0)}:{CDec(r(1)):0.##}:{CDec(r(2)):0.##}").ToArray())
        Assert.Equal(2, fe.Trans.OtherIncomeList.Count)
        ' 50 for the coffee + 10.7 for packing with VAT on top − 30 refund = 30.7.
        Assert.Equal(50D + 10.7D - 30D, fe.Trans.TransactionSummary.fGrandTotalPrice)

        ' A second list takes the place of the first.
        list = New List(Of Data_AddEditOtherIncome) From {New Data_AddEditOtherIncome With {.IncomeTypeID = 6001, .IncomeAmount = 1}}
        Assert.True(fe.OrderModule.OtherIncome_AddOrUpdateOtherIncomeFromList(fe.Trans, list, resultText), resultText)
        ' Corkage alone: 100 with VAT inside is stored as 93.46, and the two earlier rows are
        ' gone.
        Assert.Equal({"6001:1:93.46"}, fe.Rows(sql).Rows.Cast(Of DataRow).Select(Function(r) $"{r(0)}:{CDec(r(1)):0.##}:{CDec(r(2)):0.##}").ToArray())
        Assert.Equal(1, fe.Trans.OtherIncomeList.Count)
        ' 50 for the coffee + 100 corkage = 150.
        Assert.Equal(150D, fe.Trans.TransactionSummary.fGrandTotalPrice)
    End Sub

    ''' <summary>Type 0 leaves all; 3 skips the exclude VAT, 2 the service charge, each kept in the transaction row.</summary>
    <Fact>
    Public Sub ResetExcludeVATAndServiceChargeTurnsThemOff()
        Dim fe As New FrontEnd(db)
        fe.Add("C001")
        fe.Add("WN01")
        ' A shop with a service charge of 10 % of the sale price, on a transaction that charges it.
        FrontUtil.clsUtilData.POSServiceCharge = 10
        FrontUtil.clsUtilData.POSServiceChargeType = ServiceChargeType.ServiceChargeCutFromSalePrice
        Dim transSql As String = " FROM OrderTransactionFront WHERE TransactionID = " & fe.Trans.TransactionID
        ' The flag is set both in the stored row, which flags() reads, and in memory, which the
        ' summary uses.
        fe.Session.DBUtil.sqlExecute("UPDATE OrderTransactionFront SET IsCalculateServiceCharge = 1 WHERE TransactionID = " & fe.Trans.TransactionID, fe.Session.Conn)
        fe.Trans.TransactionDiscountDetail.IsCalculateServiceCharge = True
        Dim resultText As String = Nothing
        Dim summary = Function() fe.Trans.TransactionSummary
        Dim flags = Function() CInt(fe.Rows("SELECT IsCalculateServiceCharge" & transSql).Rows(0)(0))

        Assert.True(fe.OrderModule.OtherReceipt_ResetExcludeVATAndServiceCharge(fe.Trans, 0, resultText), resultText)
        ' Type 0 leaves the total at 157, with no service charge despite the flag: 50 coffee + 100
        ' wine + 7 VAT on the wine.
        Assert.Equal(157D, summary().fGrandTotalPrice)
        ' Any other type keeps the flags and counts again: 10 % of 50 / 1.07 + 100, with VAT.
        Assert.True(fe.OrderModule.OtherReceipt_ResetExcludeVATAndServiceCharge(fe.Trans, 9, resultText), resultText)
        Assert.Equal(1, flags())
        ' 50 / 1.07 = 46.73, plus 100 = 146.73; 10 % of it is 14.67, and with 7 % VAT 15.70; 157 +
        ' 15.7 = 172.7.
        Assert.Equal(15.7D, summary().ServiceCharge.fServiceChargePrice)
        Assert.Equal(172.7D, summary().fGrandTotalPrice)

        Assert.True(fe.OrderModule.OtherReceipt_ResetExcludeVATAndServiceCharge(fe.Trans, 3, resultText), resultText)
        ' The stored value goes from 1 to 2 after type 3 and to 3 after type 2, so it records what
        ' has been left out.
        Assert.Equal(2, flags())
        ' Without exclude VAT the wine's 7 % is no longer added and the service charge has no VAT
        ' part, so the total is 150 plus the charge.
        Assert.Equal(0D, summary().TransactionProductVAT.fPriceExcludeVAT)
        Assert.Equal(summary().ServiceCharge.fServiceChargeWithoutVAT, summary().ServiceCharge.fServiceChargePrice)
        Assert.Equal(Math.Round(150D + summary().ServiceCharge.fServiceChargePrice, 2), summary().fGrandTotalPrice)

        Assert.True(fe.OrderModule.OtherReceipt_ResetExcludeVATAndServiceCharge(fe.Trans, 2, resultText), resultText)
        Assert.Equal(3, flags())
        Assert.Equal(0D, summary().ServiceCharge.fServiceChargePrice)
        ' Both off: coffee and wine at their prices, 150.
        Assert.Equal(150D, summary().fGrandTotalPrice)
    End Sub

    <Fact>
    Public Sub NoCustomerIsTheNumberOfBuffetProducts()
        Dim fe As New FrontEnd(db)
        fe.Add("BF01", 2)
        fe.Add("BF02", 3)
        fe.Add("C001")
        ' Reads the stored NoCustomer and NoCustomerWhenOpen of the transaction.
        Dim customers = Function() fe.Rows("SELECT NoCustomer, NoCustomerWhenOpen FROM OrderTransactionFront WHERE TransactionID = " & fe.Trans.TransactionID).Rows(0)
        ' Not a buffet shop: nothing changes.
        fe.OrderModule.SetNoCustomerByBuffetProductForBuffetShop(fe.Trans)
        ' The shop is not set up for buffets, so the count stays 1.
        Assert.Equal(1, fe.Trans.NoCustomer)
        ' Shop-wide switches that make the buffet count apply.
        FrontUtil.clsUtilData.POSShopProperty("HasBuffetFeature") = 1
        FrontUtil.clsUtilData.POSBuffet_SaveNoCustomerByBuffetProductType = 1
        ' The stored transaction keeps the number it was opened with.
        fe.OrderModule.SetNoCustomerByBuffetProductForBuffetShop(fe.Trans.TransactionID, fe.Trans.ComputerID)
        ' 2 adult buffets + 3 kid buffets = 5 customers; the coffee does not count.
        Assert.Equal("5:1", $"{customers()(0)}:{customers()(1)}")
        ' The overload taking the transaction sets both numbers in memory and saves both.
        fe.OrderModule.SetNoCustomerByBuffetProductForBuffetShop(fe.Trans)
        Assert.Equal(5, fe.Trans.NoCustomer)
        Assert.Equal(5, fe.Trans.NoCustomerWhenOpen)
        Assert.Equal("5:5", $"{customers()(0)}:{customers()(1)}")
    End Sub

    ''' <summary>The free orders of the buffet's departments are linked to the buffet order, and set back to normal.</summary>
    <Fact>
    Public Sub BuffetOrderLinksAfterPaidTransactionAreAddedAndReset()
        ' Order detail IDs follow the adds: 1 coffee, 2 adult buffet, 3 free salad, 4 free water.
        Dim fe As New FrontEnd(db)
        fe.Add("C001")
        fe.Add("BF01", 2)
        fe.Add("FR01", 2)
        fe.Add("FR02")
        Dim resultText As String = Nothing
        Dim links As String = "SELECT OrderDetailID, OrderLinkID FROM OrderProductSetLinkDetailFront WHERE TransactionID = " & fe.Trans.TransactionID
        Dim setTypes = Function() String.Join(",", fe.Rows("SELECT ProductSetType FROM OrderDetailFront WHERE TransactionID = " & fe.Trans.TransactionID & " ORDER BY OrderDetailID").Rows.Cast(Of DataRow).Select(Function(r) r(0)))
        ' A transaction that is not there changes nothing.
        Assert.True(fe.OrderModule.Buffet_ManageOrderDataAfterPaidTransaction(6999, 1, resultText), resultText)
        ' Transaction 6999 does not exist and the call before still returns True.
        Assert.True(fe.OrderModule.Buffet_ManageOrderDataAfterPaidTransaction(fe.Trans.TransactionID, fe.Trans.ComputerID, resultText), resultText)
        ' Free salad 3 is linked to buffet order 2 and gets set type −6; free water, outside the
        ' linked department, is left alone.
        Assert.Equal({"3:2"}, fe.Rows(links).Rows.Cast(Of DataRow).Select(Function(r) $"{r(0)}:{r(1)}").ToArray())
        Assert.Equal("0,0,-6,0", setTypes())
        ' A second run adds no second link.
        Assert.True(fe.OrderModule.Buffet_ManageOrderDataAfterPaidTransaction(fe.Trans.TransactionID, fe.Trans.ComputerID, resultText), resultText)
        Assert.Equal(1, fe.Rows(links).Rows.Count)

        ' Reset drops the link and sets the salad back to set type 0.
        Assert.True(fe.OrderModule.Buffet_ResetOrderLinkToNormalForOrderDataAfterPaidTransaction(fe.Trans.TransactionID, fe.Trans.ComputerID, resultText), resultText)
        Assert.Equal(0, fe.Rows(links).Rows.Count)
        Assert.Equal("0,0,0,0", setTypes())
    End Sub

    ''' <summary>
    ''' At the end of the day the free orders of the day's paid transactions get their buffet link and discount detail,
    ''' and every order line that has no discount detail gets one from its promotions.
    ''' </summary>
    <Fact>
    Public Sub EndOfDayChecksLinksAndDiscountDetailOfPaidTransactions()
        Dim fe As New FrontEnd(db)
        ' A business day of these tests only, with two paid transactions: 6001 has a free order not linked, a free order
        ' still on the bill (linked already), free water of another department and a coffee with a member discount of 5;
        ' 6002 a kid buffet and a free order.
        FrontUtil.clsUtilData.POSCurrentDate = New Date(2001, 6, 6)
        ' Status 2 and a sale date equal to POSCurrentDate make both the day's paid transactions;
        ' these are the saved tables, not the front tables of the other tests.
        fe.Session.DBUtil.sqlExecute("INSERT INTO OrderTransaction(TransactionID, ComputerID, ShopID, SaleDate, TransactionStatusID, ReceiptID) VALUES " &
                                     "(6001, 1, 1, '2001-06-06', 2, 1), (6002, 1, 1, '2001-06-06', 2, 2)", fe.Session.Conn)
        ' Order 3 of 6001 already has set type −6 and status 2; order 5 is the coffee at 50.
        fe.Session.DBUtil.sqlExecute("INSERT INTO OrderDetail(TransactionID, ComputerID, OrderDetailID, ProductID, ProductSetType, OrderStatusID, Amount, Price, RetailPrice) VALUES " &
                                     "(6001, 1, 1, 6001, 0, 1, 2, 299, 299), (6001, 1, 2, 6006, 0, 1, 2, 0, 0), (6001, 1, 3, 6006, -6, 2, 1, 0, 0), (6001, 1, 4, 6007, 0, 1, 1, 0, 0), " &
                                     "(6001, 1, 5, 1, 0, 1, 1, 50, 50), (6002, 1, 1, 6003, 0, 1, 1, 199, 199), (6002, 1, 2, 6006, 0, 1, 1, 0, 0)", fe.Session.Conn)
        fe.Session.DBUtil.sqlExecute("INSERT INTO OrderSpaProductSetLinkDetail(TransactionID, ComputerID, OrderDetailID, ProductID, OrderLinkID) VALUES (6001, 1, 3, 6006, 1)", fe.Session.Conn)
        fe.Session.DBUtil.sqlExecute("INSERT INTO OrderPromotionDiscountDetail(TransactionID, ComputerID, OrderDetailID, TypeID, DiscountPrice) VALUES (6001, 1, 5, 1, 5)", fe.Session.Conn)
        Dim resultText As String = Nothing
        Dim paid As String = " WHERE TransactionID IN (6001, 6002) ORDER BY TransactionID, OrderDetailID"
        ' Run twice to show that a second pass adds nothing.
        For run As Integer = 1 To 2
            Assert.True(fe.OrderModule.Buffet_CheckLinkAndOrderDiscountDetailAfterPaidTransactionAtEndDay(resultText), resultText)
        Next
        ' Each free salad is linked to order 1, its transaction's buffet; the link that order 3
        ' already had stays single.
        Assert.Equal({"6001:2:1", "6001:3:1", "6002:2:1"}, fe.Rows("SELECT TransactionID, OrderDetailID, OrderLinkID FROM OrderSpaProductSetLinkDetail" & paid).Rows.Cast(Of DataRow).Select(Function(r) $"{r(0)}:{r(1)}:{r(2)}").ToArray())
        ' Free salads become −6, order 3's status goes from 2 to 1, and water, coffee and buffets
        ' keep set type 0.
        Assert.Equal({"0:1", "-6:1", "-6:1", "0:1", "0:1", "0:1", "-6:1"}, fe.Rows("SELECT ProductSetType, OrderStatusID FROM OrderDetail" & paid).Rows.Cast(Of DataRow).Select(Function(r) $"{r(0)}:{r(1)}").ToArray())
        Dim discountSql As String = "SELECT TransactionID, OrderDetailID, SalePrice, MemberDiscount FROM OrderDiscountDetail" & paid
        ' Discount detail rows with zero sale price are written for the free salads and for the
        ' free water; the buffet and coffee lines get none yet.
        Assert.Equal({"6001:2:0:0", "6001:3:0:0", "6001:4:0:0", "6002:2:0:0"}, fe.Rows(discountSql).Rows.Cast(Of DataRow).Select(Function(r) $"{r(0)}:{r(1)}:{CDec(r(2)):0.##}:{CDec(r(3)):0.##}").ToArray())

        For run As Integer = 1 To 2
            ' Run twice; the second pass finds nothing missing.
            fe.OrderModule.CheckAndReInsertMissingOrderDiscountDetailData()
        Next
        ' The lines that had no detail get one: adult buffet 2 × 299 = 598, coffee 50 less the
        ' member discount 5 = 45, kid buffet 199; the four free lines keep theirs.
        Assert.Equal({"6001:1:598:0", "6001:2:0:0", "6001:3:0:0", "6001:4:0:0", "6001:5:45:5", "6002:1:199:0", "6002:2:0:0"},
                     fe.Rows(discountSql).Rows.Cast(Of DataRow).Select(Function(r) $"{r(0)}:{r(1)}:{CDec(r(2)):0.##}:{CDec(r(3)):0.##}").ToArray())
    End Sub
End Class
