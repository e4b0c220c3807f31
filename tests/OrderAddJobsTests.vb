Imports FrontUtil
Imports POSTypeClass

''' <summary>
''' J1 search, J2 order rows for display, J3 add a product, J4 invoice order, J5 deposits, J6 other
''' product and J9 refresh, called as the front end calls them. Test rows use ids 1000-1999.
''' </summary>
<Collection("Database")>
Public Class OrderAddJobsTests
    ''' <summary>
    ''' Shared TestDatabase that xUnit hands in for the "Database" collection. Each test builds a
    ''' fresh FrontEnd from it rather than reusing one.
    ''' </summary>
    Private ReadOnly db As TestDatabase

    ''' <summary>
    ''' xUnit supplies the collection fixture through this constructor. Classes in one collection do
    ''' not run in parallel, which matters here because the tests change shared clsUtilData and
    ''' POSUtilSQL settings and put them back in Finally blocks.
    ''' </summary>
    Public Sub New(ByVal database As TestDatabase)
        db = database
    End Sub

    ''' <summary>
    ''' Runs seed or edit SQL through the front end's own session connection, so the order module
    ''' sees the rows in that same session. The SQL is sent as written, with no parameters.
    ''' </summary>
    Private Shared Sub Exec(ByVal fe As FrontEnd, ByVal sql As String)
        fe.Session.DBUtil.sqlExecute(sql, fe.Session.Conn)
    End Sub

    ''' <summary>Adds a product by its id as the front end's product button does.</summary>
    Private Shared Function AddProduct(ByVal fe As FrontEnd, ByVal productID As Integer, ByVal amount As Decimal, ByRef resultText As String,
                                       Optional ByVal seatID As Integer = 0, Optional ByVal groupNo As Integer = 0) As Boolean
        ' Reads the whole product row. If the id has no row, Rows(0) throws, so every id passed
        ' here must exist or be seeded first.
        Dim p As DataRow = fe.Rows("SELECT * FROM Products WHERE ProductID = " & productID).Rows(0)
        ' Passes the product's columns as the product button would: ProductName fills both name
        ' arguments, the sale mode comes from the current transaction, and the enable/expire
        ' window is built from the same row. The Boolean result and resultText are handed back so
        ' tests can check refusals and their messages.
        Return fe.OrderModule.AddNewProductProcess(0, seatID, groupNo, fe.Trans.SaleMode, p("ProductSet"), productID, p("ProductCode"), p("ProductName"), p("ProductName"), p("VATType"), amount,
                                                   p("DurationTime"), p("HasServiceCharge"), p("PrinterID"), p("IsOutOfStock"), ProductEnableExpireForAdd_Data.NewProductEnableExpireTime(p), True, fe.Trans, resultText)
    End Function

    ''' <summary>
    ''' Reads the stored order lines of the current transaction and computer. They are ordered by
    ''' OrderDetailID so assertions can compare them by position in the order they were added.
    ''' </summary>
    Private Function Orders(ByVal fe As FrontEnd) As DataTable
        Return fe.Rows("SELECT * FROM OrderDetailFront WHERE TransactionID = " & fe.Trans.TransactionID & " AND ComputerID = " & fe.Trans.ComputerID & " ORDER BY OrderDetailID")
    End Function

    <Fact>
    Public Sub J9_RefreshGivesEachLineItsPriceAndTheSummary()
        ' Coffee (C001, 50) is added twice and tea (T002, 35.50) once. Under the default add
        ' setting the two coffee adds land on one line, which gives the two lines checked below.
        Dim fe As New FrontEnd(db)
        fe.Add("C001")
        fe.Add("T002")
        fe.Add("C001")
        Assert.True(fe.OrderModule.RefreshTransactionOrderAndDiscountDetail(fe.Trans))
        Assert.Equal(2, fe.Trans.OrderList.Count)
        Dim coffee As Data_OrderDetail = fe.Trans.OrderList(0), tea As Data_OrderDetail = fe.Trans.OrderList(1)
        ' Coffee is 2 × 50 = 100 and tea 1 × 35.50. Together that is 135.50, and with no discount
        ' the subtotal equals the grand total.
        Assert.Equal({2D, 50D, 100D}, {coffee.fAmount, coffee.fPricePerUnit, coffee.fTotalPrice})
        Assert.Equal({1D, 35.5D, 35.5D}, {tea.fAmount, tea.fPricePerUnit, tea.fTotalPrice})
        Dim summary As Data_TransactionSummary = fe.Trans.TransactionSummary
        Assert.Equal(135.5D, summary.fSubTotalPrice)
        Assert.Equal(135.5D, summary.fGrandTotalPrice)
        ' The product amount counts units, 2 + 1 = 3, not lines.
        Assert.Equal(3D, summary.fTotalProductAmount)
        ' VAT 7 % is inside the prices: 135.50 * 7 / 107, to the shop's 4 digits.
        Assert.Equal(8.8645D, summary.TransactionProductVAT.fPriceIncludeVAT)

        ' Subtotal, grand total and number of products, in that order.
        Dim display As List(Of Data_DisplayColumnAndValue) = fe.OrderModule.GetDisplaySummaryPriceList(fe.Trans, True)
        ' The product count comes back as the decimal 3 beside the two prices. The second entry,
        ' the grand total, must carry exactly this display name.
        Assert.Equal({135.5D, 135.5D, 3D}, display.Select(Function(d) d.ColumnValue).ToArray())
        Assert.Equal("ราคารวมทั้งหมด", display(1).ColumnName)

        ' The discount detail and the summary are read again from the database.
        Exec(fe, "UPDATE OrderDetailFront SET Amount = 3 WHERE TransactionID = " & fe.Trans.TransactionID & " AND ComputerID = 1 AND ProductID = 2")
        Assert.True(fe.OrderModule.RefreshTransactionDiscountDetailAndSummary(True, True, fe.Trans))
        ' The tea line was changed to 3 only in the table, and the refresh picks it up: 100 + 3 ×
        ' 35.50 = 206.50.
        Assert.Equal(206.5D, fe.Trans.TransactionSummary.fGrandTotalPrice)
        ' With this test database's settings, the discount detail read back reports discounts
        ' calculated after VAT.
        Assert.Equal(CalculateDiscountProductBy.AfterVAT, fe.Trans.TransactionDiscountDetail.CalculateDiscountFrom)

        ' A transaction that has no row gives False.
        Dim missing As New Data_TransactionDetail With {.TransactionID = 1999, .ComputerID = 1}
        ' TransactionID 1999 lies in the test id range but has no rows, so the refresh reports
        ' False.
        Assert.False(fe.OrderModule.RefreshTransactionOrderAndDiscountDetail(missing))
    End Sub

    <Fact>
    Public Sub J1_SearchFindsTheProductsOfTheSaleMode()
        Dim fe As New FrontEnd(db)
        ' J1CUP is flagged only for sale mode 2 (SaleMode1 = 0), and J1MUG for both modes. The
        ' prices follow the same split: J1MUG is 20 in mode 1 and 18 in mode 2.
        Exec(fe, "INSERT INTO Products(ProductID, ProductCode, ProductBarCode, ProductName, ProductDeptID, ProductTypeID, VATType, SaleMode1, SaleMode2) VALUES " &
                 "(1001, 'J1CUP', '8851001', 'J1 takeaway cup', 1, 2, 1, 0, 1), (1002, 'J1MUG', '8851002', 'J1 mug', 1, 2, 1, 1, 1)")
        Exec(fe, "INSERT INTO ProductPrice(ProductID, SaleMode, ProductPrice, FromDate, ToDate, MainPrice) VALUES " &
                 "(1001, 2, 12.25, '2000-01-01', '2099-12-31', 1), (1002, 1, 20, '2000-01-01', '2099-12-31', 1), (1002, 2, 18, '2000-01-01', '2099-12-31', 1)")
        Dim found As New List(Of Data_SearchProductDetail)
        ' Starts non-empty so the next assertion shows that a successful search clears resultText.
        Dim resultText As String = "x"

        ' Tea's barcode finds exactly one product in sale mode 1, with its mode-1 price of 35.50
        ' and its name.
        Assert.True(fe.OrderModule.SearchProductBarCode("8850002", 1, True, found, resultText))
        Assert.Equal("", resultText)
        Assert.Equal({"T002"}, found.Select(Function(p) p.ProductCode).ToArray())
        Assert.Equal(35.5D, found(0).ProductPrice)
        Assert.Equal("Tea", found(0).ProductName)
        ' Without the right to see prices the price is 0.
        Assert.True(fe.OrderModule.SearchProductBarCode("T002", 1, False, found, resultText))
        Assert.Equal(0D, found(0).ProductPrice)

        ' By part of the name or code: only the products of the sale mode.
        Assert.True(fe.OrderModule.SearchProductFromCodeAndName("J1", 1, found, resultText))
        Assert.Equal({"J1MUG"}, found.Select(Function(p) p.ProductCode).ToArray())
        ' Lowercase with a trailing space still matches both codes in sale mode 2. The codes are
        ' sorted before comparing because the search order is not checked.
        Assert.True(fe.OrderModule.SearchProductFromCodeAndName("j1 ", 2, found, resultText))
        Assert.Equal({"J1CUP", "J1MUG"}, found.Select(Function(p) p.ProductCode).OrderBy(Function(c) c).ToArray())
        ' In sale mode 2 the mode-2 price row (18) is used, not the mode-1 price of 20.
        Assert.True(fe.OrderModule.SearchProductBarCode("8851002", 2, True, found, resultText))
        Assert.Equal(18D, found.Single().ProductPrice)
        ' The cup's barcode finds nothing in sale mode 1, and the call still returns True with an
        ' empty list.
        Assert.True(fe.OrderModule.SearchProductBarCode("8851001", 1, True, found, resultText))
        Assert.Empty(found)

        ' A word that matches nothing: an empty list and True; a quote in the word is no fault.
        Assert.True(fe.OrderModule.SearchProductFromCodeAndName("no such 'thing", 1, found, resultText))
        Assert.Empty(found)
        Assert.Equal("", resultText)
    End Sub
    ''' <summary>
    ''' Runs POSAmountWhenAddOrderType through the values 0, 1 and another value, then checks a
    ''' product that its sale mode refuses.
    ''' </summary>
    <Fact>
    Public Sub J3_NormalProductGrowsItsLineOrAddsOneAsTheSettingSays()
        Dim resultText As String = ""
        ' The setting is shared by every test, so the Finally puts it back to 0 even when an
        ' assertion inside fails.
        Try
            ' 0: a product added again grows its line, with price, VAT and summary recalculated.
            clsUtilData.POSAmountWhenAddOrderType = 0
            Dim fe As New FrontEnd(db)
            fe.Add("C001")
            fe.Add("C001", 2)
            fe.Add("T002")
            ' With setting 0, C001 added with 1 and then 2 ends as one line of 3, and tea stays
            ' its own line. That is 3 × 50 = 150, plus 35.50, giving 185.50.
            Assert.Equal({3D, 1D}, Orders(fe).Rows.Cast(Of DataRow).Select(Function(r) CDec(r("Amount"))).ToArray())
            Assert.Equal({150D, 35.5D}, fe.Trans.OrderList.Select(Function(o) o.fTotalPrice).ToArray())
            Assert.Equal(185.5D, fe.Trans.TransactionSummary.fGrandTotalPrice)
            ' VAT is inside the price: 185.50 × 7 / 107 = 12.13551…, kept to four digits as
            ' 12.1355.
            Assert.Equal(12.1355D, fe.Trans.TransactionSummary.TransactionProductVAT.fPriceIncludeVAT)
            ' An amount of 0 adds nothing and is no fault.
            Assert.True(AddProduct(fe, 1, 0, resultText))
            Assert.Equal(2, Orders(fe).Rows.Count)

            ' 1: one line for each unit.
            clsUtilData.POSAmountWhenAddOrderType = 1
            ' A new FrontEnd gives a new transaction, so the lines from the previous setting do
            ' not count here.
            fe = New FrontEnd(db)
            fe.Add("C001", 2)
            fe.Add("C001")
            ' Adds of 2 and then 1 become three lines of 1 each. The total is still 3 × 50 = 150.
            Assert.Equal({1D, 1D, 1D}, Orders(fe).Rows.Cast(Of DataRow).Select(Function(r) CDec(r("Amount"))).ToArray())
            Assert.Equal(150D, fe.Trans.TransactionSummary.fGrandTotalPrice)

            ' Any other value: a new line with the whole amount.
            clsUtilData.POSAmountWhenAddOrderType = 2
            fe = New FrontEnd(db)
            fe.Add("C001", 2)
            fe.Add("C001")
            ' The first add keeps its 2 units on one line, and the second add makes a new line of
            ' 1, again 150 in all.
            Assert.Equal({2D, 1D}, Orders(fe).Rows.Cast(Of DataRow).Select(Function(r) CDec(r("Amount"))).ToArray())
            Assert.Equal(150D, fe.Trans.TransactionSummary.fGrandTotalPrice)
        Finally
            clsUtilData.POSAmountWhenAddOrderType = 0
        End Try

        ' Coffee is not sold in sale mode 2: False with its message, nothing added.
        Dim fe2 As New FrontEnd(db, 2)
        Assert.False(AddProduct(fe2, 1, 1, resultText))
        ' Only the part of the message naming the sale mode is checked.
        Assert.Contains("Sale Mode", resultText)
        Assert.Equal(0, Orders(fe2).Rows.Count)
    End Sub
    <Fact>
    Public Sub J3_ProductThatMayNotBeSoldNowIsRefusedWithItsMessage()
        Dim fe As New FrontEnd(db)
        ' The dates are relative to the database's current date, so whenever the test runs 1070
        ' expired yesterday and 1071 opens tomorrow. 1072 is flagged out of stock and has no date
        ' limits.
        Exec(fe, "INSERT INTO Products(ProductID, ProductCode, ProductName, ProductDeptID, ProductTypeID, VATType, SaleMode1, IsOutOfStock, ProductEnableDateTime, ProductExpireDateTime) VALUES " &
                 "(1070, 'J3OLD', 'J3 Old menu', 1, 1, 1, 1, 0, NULL, CURDATE() - INTERVAL 1 DAY), (1071, 'J3NEW', 'J3 New menu', 1, 1, 1, 1, 0, CURDATE() + INTERVAL 1 DAY, NULL), " &
                 "(1072, 'J3SOLD', 'J3 Sold out', 1, 1, 1, 1, 1, NULL, NULL)")
        Exec(fe, "INSERT INTO ProductPrice(ProductID, SaleMode, ProductPrice, FromDate, ToDate, MainPrice) VALUES " &
                 "(1070, 1, 10, '2000-01-01', '2099-12-31', 1), (1071, 1, 10, '2000-01-01', '2099-12-31', 1), (1072, 1, 10, '2000-01-01', '2099-12-31', 1)")
        Dim resultText As String = ""
        ' Each refusal returns False and a message. Only the start of the text is compared.
        Assert.False(AddProduct(fe, 1070, 1, resultText))
        Assert.StartsWith("สินค้าที่เลือกไม่สามารถขายได้แล้วหลังจาก", resultText)
        Assert.False(AddProduct(fe, 1071, 1, resultText))
        Assert.StartsWith("สินค้าที่เลือกยังไม่สามารถขายได้", resultText)
        Try
            ' With DoesntSale the out-of-stock flag blocks the add. Config is put back in Finally,
            ' so the add below and later tests see it.
            clsUtilData.POSOutOfStockType = OutOfStockProduct.DoesntSale
            Assert.False(AddProduct(fe, 1072, 1, resultText))
            Assert.Equal("สินค้าที่เลือกหมดชั่วคราวทำให้ไม่สามารถเพิ่มสินค้าได้", resultText)
        Finally
            clsUtilData.POSOutOfStockType = OutOfStockProduct.Config
        End Try
        ' Out of stock only blocks the sale when the shop says so.
        Assert.True(AddProduct(fe, 1072, 1, resultText), resultText)
        ' The out-of-stock product went in as one line of 1 at its price of 10.
        Assert.Equal({"1072:1:10"}, Lines(Orders(fe)))
    End Sub

    <Fact>
    Public Sub J3_SizeAndAmountDialogsAddWhatIsPickedAndACancelAddsNothing()
        Dim fe As New FrontEnd(db)
        ' 1010 is a size product (ProductSet 2) with no price of its own, and its sizes 1011 and
        ' 1012 are plain products. 1013 (ProductSet 5) asks for a typed amount, and 1014 is plain
        ' and is used with amount buttons.
        Exec(fe, "INSERT INTO Products(ProductID, ProductCode, ProductName, ProductDeptID, ProductTypeID, ProductSet, VATType, SaleMode1) VALUES " &
                 "(1010, 'J3LAT', 'J3 Latte', 1, 2, 2, 1, 1), (1011, 'J3LATS', 'Latte S', 1, 2, 0, 1, 1), (1012, 'J3LATL', 'Latte L', 1, 2, 0, 1, 1), " &
                 "(1013, 'J3RICE', 'J3 Rice by weight', 1, 1, 5, 1, 1), (1014, 'J3BUN', 'J3 Bun', 1, 1, 0, 1, 1)")
        Exec(fe, "INSERT INTO ProductPrice(ProductID, SaleMode, ProductPrice, FromDate, ToDate, MainPrice) VALUES " &
                 "(1011, 1, 40, '2000-01-01', '2099-12-31', 1), (1012, 1, 55, '2000-01-01', '2099-12-31', 1), " &
                 "(1013, 1, 12.5, '2000-01-01', '2099-12-31', 1), (1014, 1, 8, '2000-01-01', '2099-12-31', 1)")
        ' The component group links the latte to its two sizes as materials, and the size dialog
        ' lists their names.
        Exec(fe, "INSERT INTO PComponentGroup(PGroupID, ProductID, SaleMode, StartDate) VALUES (1010, 1010, 1, '2000-01-01')")
        Exec(fe, "INSERT INTO ProductComponent(PComponentID, PGroupID, ProductID, SaleMode, MaterialID, MaterialAmount) VALUES (1010, 1010, 1010, 1, 1011, 1), (1011, 1010, 1010, 1, 1012, 1)")
        ' Two amount buttons, 2 and 6, for 1014 at product level 1.
        Exec(fe, "INSERT INTO FrontProductionProductAmountButton(ProductLevelID, ProductID, ProductAmount) VALUES (1, 1014, 2), (1, 1014, 6)")
        Dim resultText As String = ""
        Dim shown As String() = Nothing, message As String = ""

        ' Size product: the sizes are shown and the picked one is added with its own price.
        Dialogs.Answer(Of frmAddProductSize)(Sub(f)
                                                 ' Captures the button captions in panel order, then
                                                 ' clicks the second one, Latte L.
                                                 shown = f.pnlSelectButton.Controls.Cast(Of Control).Select(Function(c) c.Text).ToArray()
                                                 CType(f.pnlSelectButton.Controls(1), Button).PerformClick()
                                             End Sub)
        ' The caller's amount of 2 is kept, so the line is 1012 × 2 at 55, the size's own price.
        Assert.True(AddProduct(fe, 1010, 2, resultText))
        Assert.Equal({"Latte S", "Latte L"}, shown)
        Dialogs.Answer(Of frmAddProductSize)(Sub(f) f.xcmdCancel.PerformClick())
        ' With the size dialog cancelled, the call still returns True but adds no line.
        Assert.True(AddProduct(fe, 1010, 1, resultText))

        ' Amounted product: the typed amount replaces the caller's; 0 is refused in the dialog.
        Dialogs.Answer(Of frmAddProductAmount)(Sub(f)
                                                   ' First tries 0. The message handler is set up
                                                   ' before OK is clicked, since that click is what
                                                   ' shows the message.
                                                   f.txtAmount.Text = "0"
                                                   Dialogs.Answer(Of POSAuthorizeAndMessageModule.FormMessageDialog)(Sub(m)
                                                                                                                        message = m.lblMessage.Text
                                                                                                                        m.cmdOK.PerformClick()
                                                                                                                    End Sub)
                                                   f.xcmdOk.PerformClick()
                                                   ' The second try, 1.5, is accepted and replaces the
                                                   ' caller's amount of 1.
                                                   f.txtAmount.Text = "1.5"
                                                   f.xcmdOk.PerformClick()
                                               End Sub)
        Assert.True(AddProduct(fe, 1013, 1, resultText))
        Assert.NotEqual("", message)
        Dialogs.Answer(Of frmAddProductAmount)(Sub(f) f.xcmdCancel.PerformClick())
        Assert.True(AddProduct(fe, 1013, 1, resultText))

        ' Amount buttons of the production program.
        Try
            ' Setting 1 makes the add show the amount buttons. It goes back to 0 in Finally.
            clsUtilData.POSFrontProgramFor = 1
            Dialogs.Answer(Of frmProductAmountButton)(Sub(f)
                                                          shown = f.pnlSelectButton.Controls.Cast(Of Control).Select(Function(c) c.Text).ToArray()
                                                          ' Clicks the second button, amount 6, which replaces
                                                          ' the caller's 1.
                                                          CType(f.pnlSelectButton.Controls(1), Button).PerformClick()
                                                      End Sub)
            Assert.True(AddProduct(fe, 1014, 1, resultText))
            Assert.Equal(2, shown.Length)
            Dialogs.Answer(Of frmProductAmountButton)(Sub(f) f.xcmdCancel.PerformClick())
            Assert.True(AddProduct(fe, 1014, 1, resultText))
        Finally
            clsUtilData.POSFrontProgramFor = 0
        End Try

        Dim rows As DataTable = Orders(fe)
        ' The size product itself has no line, and the cancelled dialogs added nothing. Lines are
        ' 1012 × 2 at 55, 1013 × 1.5 at 12.50 and 1014 × 6 at 8.
        Assert.Equal({"1012:2:55", "1013:1.5:12.5", "1014:6:8"}, rows.Rows.Cast(Of DataRow).Select(Function(r) r("ProductID") & ":" & CDec(r("Amount")).ToString("0.##") & ":" & CDec(r("Price")).ToString("0.##")).ToArray())
        ' 110 + 18.75 + 48 = 176.75.
        Assert.Equal(176.75D, fe.Trans.TransactionSummary.fGrandTotalPrice)
    End Sub
    <Fact>
    Public Sub J3_SetProductAddsItsItemsAndGrowsThemTogether()
        ' Computer 2 prints to the kitchen.
        Dim fe As New FrontEnd(db, computerID:=2)
        ' 1020 is a set (ProductSet 1) of one soup and two rice per set, and all three products
        ' use printer '1'.
        Exec(fe, "INSERT INTO Products(ProductID, ProductCode, ProductName, ProductDeptID, ProductTypeID, ProductSet, VATType, SaleMode1, PrinterID) VALUES " &
                 "(1020, 'J3SET', 'J3 Set lunch', 1, 1, 1, 1, 1, '1'), (1021, 'J3SOUP', 'Soup', 1, 1, 0, 1, 1, '1'), (1022, 'J3RICE2', 'Rice', 1, 1, 0, 1, 1, '1')")
        Exec(fe, "INSERT INTO ProductPrice(ProductID, SaleMode, ProductPrice, FromDate, ToDate, MainPrice) VALUES " &
                 "(1020, 1, 99, '2000-01-01', '2099-12-31', 1), (1021, 1, 30, '2000-01-01', '2099-12-31', 1), (1022, 1, 20, '2000-01-01', '2099-12-31', 1)")
        Exec(fe, "INSERT INTO PComponentGroup(PGroupID, ProductID, SaleMode, SetGroupNo, StartDate) VALUES (1020, 1020, 1, 1, '2000-01-01')")
        Exec(fe, "INSERT INTO ProductComponent(PComponentID, PGroupID, ProductID, SaleMode, MaterialID, MaterialAmount) VALUES (1020, 1020, 1020, 1, 1021, 1), (1021, 1020, 1020, 1, 1022, 2)")
        Dim resultText As String = ""
        Try
            ' Makes the set's items go in as lines with the set. It is restored to False
            ' afterwards.
            clsUtilData.POSAddProductInProductSetInOrder = True
            Assert.True(AddProduct(fe, 1020, 1, resultText), resultText)
            ' The second add of the same set grows the set line and its item lines instead of
            ' adding new ones.
            Assert.True(AddProduct(fe, 1020, 1, resultText), resultText)
        Finally
            clsUtilData.POSAddProductInProductSetInOrder = False
        End Try
        Dim rows As DataTable = Orders(fe)
        ' The set line is 2 × 99 with ProductSetType 1. The item lines are soup 2 × 1 and rice 2 ×
        ' 2 = 4, each at price 0 with ProductSetType -1, so the set's price counts once.
        Assert.Equal({"1020:2:99:1", "1021:2:0:-1", "1022:4:0:-1"}, rows.Rows.Cast(Of DataRow).Select(Function(r) r("ProductID") & ":" & CDec(r("Amount")).ToString("0.##") & ":" & CDec(r("Price")).ToString("0.##") & ":" & r("ProductSetType")).ToArray())
        ' The items have no service charge and are to be printed.
        Assert.Equal({"0:1", "0:1"}, rows.Rows.Cast(Of DataRow).Skip(1).Select(Function(r) r("HasServiceCharge") & ":" & r("PrintStatus")).ToArray())
        ' The set's 99 by weight (ex-VAT 28.04 and 37.38): the soup's 42.43 + VAT 2.97 rounded to 45, its VAT
        ' 45 - 45 / 1.07; the rice the rest of 99 and of VAT 6.93; doubled with the second set.
        Assert.Equal({"84.1122/5.8878", "113.8878/7.9722"}, fe.Rows("SELECT CommissionPrice, CommissionPriceVAT FROM OrderProductSetLinkDetailFront WHERE TransactionID = " & fe.Trans.TransactionID &
                     " AND ComputerID = " & fe.Trans.ComputerID & " ORDER BY OrderDetailID").Rows.Cast(Of DataRow).Select(Function(r) CDec(r(0)).ToString("0.####") & "/" & CDec(r(1)).ToString("0.####")).ToArray())
        ' Only the set price counts: 2 × 99 = 198.
        Assert.Equal(198D, fe.Trans.TransactionSummary.fGrandTotalPrice)
        ' A refresh from the stored rows keeps the same total. It also reports no service charge
        ' on any of the three lines, the set line included.
        Assert.True(fe.OrderModule.RefreshTransactionOrderAndDiscountDetail(fe.Trans))
        Assert.Equal(198D, fe.Trans.TransactionSummary.fGrandTotalPrice)
        Assert.Equal({False, False, False}, fe.Trans.OrderList.Select(Function(o) o.bHasServiceCharge).ToArray())
    End Sub
    <Fact>
    Public Sub J3_FlexibleProductAddsThePickedItemsWithTheSet()
        Dim fe As New FrontEnd(db)
        ' 1030 is a flexible set (ProductSet 6). Fries are its fixed part, and cola and juice are
        ' the choices.
        Exec(fe, "INSERT INTO Products(ProductID, ProductCode, ProductName, ProductDeptID, ProductTypeID, ProductSet, VATType, SaleMode1) VALUES " &
                 "(1030, 'J3COMBO', 'J3 Combo', 1, 1, 6, 1, 1), (1031, 'J3FRIES', 'Fries', 1, 1, 0, 1, 1), (1032, 'J3COLA', 'Cola', 1, 2, 0, 1, 1), (1033, 'J3JUICE', 'Juice', 1, 2, 0, 1, 1)")
        Exec(fe, "INSERT INTO ProductPrice(ProductID, SaleMode, ProductPrice, FromDate, ToDate, MainPrice) VALUES " &
                 "(1030, 1, 120, '2000-01-01', '2099-12-31', 1), (1031, 1, 40, '2000-01-01', '2099-12-31', 1), (1032, 1, 25, '2000-01-01', '2099-12-31', 1), (1033, 1, 35, '2000-01-01', '2099-12-31', 1)")
        ' Group 0, 'Fixed', holds the fries. Group 1, 'Drink', is flagged
        ' RequireAddAmountForProduct.
        Exec(fe, "INSERT INTO PComponentGroup(PGroupID, ProductID, SaleMode, SetGroupNo, SetGroupName, RequireAddAmountForProduct, StartDate) VALUES " &
                 "(1030, 1030, 1, 0, 'Fixed', 0, '2000-01-01'), (1031, 1030, 1, 1, 'Drink', 1, '2000-01-01')")
        ' Juice carries FlexibleProductPrice 10 with FlexibleIncludePrice 1 and button order 2,
        ' while cola and fries carry 0. The juice line is priced at that 10.
        Exec(fe, "INSERT INTO ProductComponent(PComponentID, PGroupID, ProductID, SaleMode, MaterialID, MaterialAmount, FlexibleProductPrice, FlexibleIncludePrice, ButtonOrder) VALUES " &
                 "(1030, 1030, 1030, 1, 1031, 1, 0, 0, 1), (1031, 1031, 1030, 1, 1032, 1, 0, 0, 1), (1032, 1031, 1030, 1, 1033, 1, 10, 1, 2)")
        Dim resultText As String = ""
        Dim shown As String() = Nothing, okBeforePick As Boolean = True

        Dialogs.Answer(Of frmAddFlexibleProduct)(Sub(f)
                                                     ' Only enabled buttons with a caption are counted,
                                                     ' so the list shows which choices the dialog offers.
                                                     Dim buttons = f.pnlFlexibleProduct.Controls.Cast(Of Control).Where(Function(c) c.Enabled AndAlso c.Text <> "").ToList()
                                                     shown = buttons.Select(Function(c) c.Text).ToArray()
                                                     ' Read before any pick, because the test expects the
                                                     ' add button to stay disabled until a drink is
                                                     ' chosen.
                                                     okBeforePick = f.xcmdAddFlexibleProduct.Enabled
                                                     CType(buttons.First(Function(c) c.Text = "Juice"), Button).PerformClick()
                                                     f.xcmdAddFlexibleProduct.PerformClick()
                                                 End Sub)
        Assert.True(AddProduct(fe, 1030, 1, resultText), resultText)
        Assert.Equal({"Cola", "Juice"}, shown)
        Assert.False(okBeforePick)
        Dialogs.Answer(Of frmAddFlexibleProduct)(Sub(f) f.xcmdCancel.PerformClick())
        ' Cancelling the flexible dialog returns True and adds nothing.
        Assert.True(AddProduct(fe, 1030, 1, resultText))

        Dim rows As DataTable = Orders(fe)
        ' The set is at 120, fries at 0 and the picked juice at 10, while cola has no line. 120 +
        ' 10 = 130.
        Assert.Equal({"1030:1:120", "1031:1:0", "1033:1:10"}, rows.Rows.Cast(Of DataRow).Select(Function(r) r("ProductID") & ":" & CDec(r("Amount")).ToString("0.##") & ":" & CDec(r("Price")).ToString("0.##")).ToArray())
        Assert.Equal(130D, fe.Trans.TransactionSummary.fGrandTotalPrice)
    End Sub
    <Fact>
    Public Sub J3_EVoucherAndOpenPriceDialogs()
        Dim fe As New FrontEnd(db)
        Exec(fe, "INSERT INTO Products(ProductID, ProductCode, ProductName, ProductDeptID, ProductTypeID, ProductSet, VATType, SaleMode1) VALUES " &
                 "(1040, 'J3GV', 'J3 Gift voucher', 1, 0, 0, 1, 1), (1041, 'J3FISH', 'J3 Market fish', 1, 1, 0, 1, 1)")
        Exec(fe, "INSERT INTO ProductPrice(ProductID, SaleMode, ProductPrice, FromDate, ToDate, MainPrice) VALUES (1040, 1, 500, '2000-01-01', '2099-12-31', 1)")
        ' The product's e-voucher header is 'GV', and the server table knows GV0001 and GV0002.
        Exec(fe, "INSERT INTO ProductEVoucherSetting(ProductID, VoucherTypeID, VoucherHeader) VALUES (1040, 1, 'GV')")
        Exec(fe, "INSERT INTO EVoucher_ServerVoucher(VoucherSerialNumber, VoucherNo, PromoCode) VALUES ('GV0001', 'R-0001', 'GV'), ('GV0002', 'R-0002', 'GV')")
        ' GV0002 is recorded as sold on another transaction (1998), so taking it here is refused.
        Exec(fe, "INSERT INTO EVoucher_PurchaseVoucherDetail(TransactionID, ComputerID, OrderDetailID, VoucherSerialNumber) VALUES (1998, 1, 1, 'GV0002')")
        Dim resultText As String = ""
        Dim shown As String = ""
        Dim messages As New List(Of String)

        ' E-voucher product: the dialog shows the voucher and its price. A number that the
        ' e-voucher server knows is taken; an unknown one and one sold before are refused with a
        ' message. The line holds the one voucher taken.
        Try
            ' The e-voucher feature is on only for this add and is restored in Finally.
            clsUtilData.POSEVoucherSetting.HasEVoucherFeature = True
            Dialogs.Answer(Of frmAddEVoucherNumber)(Sub(f)
                                                        shown = f.txtVoucherName.Text & " " & f.txtProductPrice.Text
                                                        f.txtCustomerName.Text = "Ann"
                                                        ' "gv0001" is typed in lowercase yet taken, GV0404
                                                        ' is unknown, and GV0002 is already sold. A message
                                                        ' answer is set before each of the two bad numbers
                                                        ' because each of those inserts shows one message.
                                                        For Each number As String In {"gv0001", "GV0404", "GV0002"}
                                                            If number <> "gv0001" Then
                                                                Dialogs.Answer(Of POSAuthorizeAndMessageModule.FormMessageDialog)(Sub(m)
                                                                                                                                     messages.Add(m.lblMessage.Text)
                                                                                                                                     m.cmdOK.PerformClick()
                                                                                                                                 End Sub)
                                                            End If
                                                            f.txtEVoucherNumber.Text = number
                                                            f.cmdInsertEVoucher.PerformClick()
                                                        Next
                                                        ' Cancel closes the dialog after the voucher was
                                                        ' taken, and the add still returns True with that
                                                        ' voucher.
                                                        f.cmdCancel.PerformClick()
                                                    End Sub)
            Assert.True(AddProduct(fe, 1040, 1, resultText), resultText)
        Finally
            clsUtilData.POSEVoucherSetting.HasEVoucherFeature = False
        End Try
        Assert.Equal("J3 Gift voucher 500.00", shown)
        Assert.Equal({"The e-voucher server does not know this e-voucher number.", "หมายเลข Voucher นี้มีการขายไปแล้ว"}, messages)
        Dim sold As DataRow = fe.Rows("SELECT * FROM EVoucher_PurchaseVoucherDetailFront WHERE TransactionID = " & fe.Trans.TransactionID).Rows(0)
        ' The stored voucher holds the server's uppercase serial, its VoucherNo, the product's
        ' header, the typed customer name and the OrderDetailID of the voucher line.
        Assert.Equal({"GV0001", "R-0001", "GV", "Ann", CStr(Orders(fe).Rows(0)("OrderDetailID"))}, {sold("VoucherSerialNumber"), sold("VoucherNo"), sold("VoucherHeader"), sold("CustomerName"), CStr(sold("OrderDetailID"))})

        ' A product without a price asks for one. Cancelled: nothing is added, and the empty
        ' text tells the caller that it is no fault.
        Dialogs.Answer(Of frmInsertProductPrice)(Sub(f) f.xcmdKeyPadCancel.PerformClick())
        Assert.False(AddProduct(fe, 1041, 1, resultText))
        Assert.Equal("", resultText)
        Dialogs.Answer(Of frmInsertProductPrice)(Sub(f)
                                                     f.txtPrice.Text = "120.50"
                                                     f.xcmdKeyPadOK.PerformClick()
                                                 End Sub)
        ' The typed price of 120.50 is used for both units: 2 × 120.50 = 241.
        Assert.True(AddProduct(fe, 1041, 2, resultText), resultText)

        Dim rows As DataTable = Orders(fe)
        Assert.Equal({"1040:1:500", "1041:2:120.5"}, rows.Rows.Cast(Of DataRow).Select(Function(r) r("ProductID") & ":" & CDec(r("Amount")).ToString("0.##") & ":" & CDec(r("Price")).ToString("0.##")).ToArray())
        ' 500 + 241 = 741.
        Assert.Equal(741D, fe.Trans.TransactionSummary.fGrandTotalPrice)
    End Sub
    <Fact>
    Public Sub J2_SeatAndGroupNamesGoBeforeTheProductName()
        Dim fe As New FrontEnd(db)
        ' Seat 1001 is named '3', and group 1001 has the short name 'A'.
        Exec(fe, "INSERT INTO SeatNo(SeatID, SeatName) VALUES (1001, '3')")
        Exec(fe, "INSERT INTO OrderGroupNoMapping(GroupNo, GroupNoName, GroupNoShortName) VALUES (1001, 'Group A', 'A')")
        Dim resultText As String = ""
        ' Four lines: seat and group, seat only, neither, and seat 1999, which has no SeatNo row.
        Assert.True(AddProduct(fe, 1, 1, resultText, 1001, 1001), resultText)
        Assert.True(AddProduct(fe, 2, 1, resultText, 1001, 0), resultText)
        Assert.True(AddProduct(fe, 1, 1, resultText, 0, 0), resultText)
        Assert.True(AddProduct(fe, 2, 1, resultText, 1999, 0), resultText)
        Dim sql As String = "SELECT od.*, p.ProductName FROM OrderDetailFront od INNER JOIN Products p ON p.ProductID = od.ProductID WHERE od.TransactionID = " &
                            fe.Trans.TransactionID & " AND od.ComputerID = 1 ORDER BY od.OrderDetailID"
        Try
            ' Both flags are shared. They are turned on here and put back off in Finally.
            POSDBSQLFront.POSUtilSQL.POSAssignSeatWhenOrder = True
            POSDBSQLFront.POSUtilSQL.POSAssignGroupNoWhenOrder = True
            Dim dtOrder As DataTable = fe.Rows(sql)
            ' Fills the SeatName and OrderGroupName columns of the table just read. The seat name
            ' stays empty for no seat and for an unknown seat.
            fe.OrderModule.SetSeatAndOrderGroupNameInOrderDataTable(fe.Trans.TransactionID, 1, dtOrder)
            Assert.Equal({"3", "3", "", ""}, dtOrder.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("SeatName"))).ToArray())
            Assert.Equal("Group A", dtOrder.Rows(0)("OrderGroupName"))
            ' An unknown seat (1999) shows no seat.
            Assert.Equal({"A-3 Coffee", "3 Tea", "Coffee", "Tea"}, dtOrder.Rows.Cast(Of DataRow).Select(Function(r) fe.OrderModule.GetDisplayProductNameFromOrderDataTable(r)).ToArray())

            ' With seats and groups turned off only the product name is shown.
            POSDBSQLFront.POSUtilSQL.POSAssignSeatWhenOrder = False
            POSDBSQLFront.POSUtilSQL.POSAssignGroupNoWhenOrder = False
            dtOrder = fe.Rows(sql)
            fe.OrderModule.SetSeatAndOrderGroupNameInOrderDataTable(fe.Trans.TransactionID, 1, dtOrder)
            ' With the flags off, the filled table gives only the product name, even for the line
            ' with seat and group.
            Assert.Equal("Coffee", fe.OrderModule.GetDisplayProductNameFromOrderDataTable(dtOrder.Rows(0)))
        Finally
            POSDBSQLFront.POSUtilSQL.POSAssignSeatWhenOrder = False
            POSDBSQLFront.POSUtilSQL.POSAssignGroupNoWhenOrder = False
        End Try
    End Sub
    ''' <summary>
    ''' Formats each row as ProductID:Amount:Price, with amount and price in "0.##", so 1.50 shows
    ''' as "1.5" and 500.00 as "500".
    ''' </summary>
    Private Shared Function Lines(ByVal rows As DataTable) As String()
        Return rows.Rows.Cast(Of DataRow).Select(Function(r) CStr(r("ProductID")) & ":" & CDec(r("Amount")).ToString("0.##") & ":" & CDec(r("Price")).ToString("0.##")).ToArray()
    End Function

    <Fact>
    Public Sub J4_InvoiceOrderIsAddedAtTheInvoicePrice()
        Dim fe As New FrontEnd(db)
        ' The invoice product has no price row, and the price comes from the call.
        Exec(fe, "INSERT INTO Products(ProductID, ProductCode, ProductName, ProductDeptID, ProductTypeID, VATType, SaleMode1) VALUES (1050, 'J4INV', 'J4 Invoice', 1, 0, 1, 1)")
        Dim resultText As String = "x"
        ' The given price of 1234.50 is used. resultText, set to "x" before, is cleared on
        ' success.
        Assert.True(fe.OrderModule.CAC_AddInvoiceOrder(1050, "J4INV", "J4 Invoice", "J4 Invoice", 1, 1, 1234.5D, fe.Trans, resultText), resultText)
        Assert.Equal("", resultText)
        ' Each invoice is a line of its own, also for the same product.
        Assert.True(fe.OrderModule.CAC_AddInvoiceOrder(1050, "J4INV", "J4 Invoice", "J4 Invoice", 1, 2, 100.25D, fe.Trans, resultText), resultText)

        ' The same product stays as two lines: 1 × 1234.50 and 2 × 100.25 = 200.50, giving 1435 in
        ' all.
        Assert.Equal({"1050:1:1234.5", "1050:2:100.25"}, Lines(Orders(fe)))
        Assert.Equal({1234.5D, 200.5D}, fe.Trans.OrderList.Select(Function(o) o.fTotalPrice).ToArray())
        Assert.Equal(1435D, fe.Trans.TransactionSummary.fGrandTotalPrice)
        ' An invoice with no product (ID 0) is shown under the name it is given.
        Assert.True(fe.OrderModule.CAC_AddInvoiceOrder(0, "", "Old bill", "Old bill", 1, 1, 15D, fe.Trans, resultText), resultText)
        Assert.Equal("Old bill", fe.Trans.OrderList(2).szProductName)
        ' 1435 + 15 = 1450.
        Assert.Equal(1450D, fe.Trans.TransactionSummary.fGrandTotalPrice)
    End Sub

    <Fact>
    Public Sub J5_DepositRowsAndTheDepositOrdersOfADepositTransaction()
        Dim fe As New FrontEnd(db)
        Exec(fe, "INSERT INTO Products(ProductID, ProductCode, ProductName, ProductDeptID, ProductTypeID, VATType, SaleMode1) VALUES " &
                 "(1060, 'J5DEP', 'J5 Deposit', 1, 0, 1, 1), (1061, 'J5USE', 'J5 Deposit used', 1, 0, 1, 1)")
        Dim resultText As String = "x"
        ' The deposit setting is saved and put back in Finally, since the test replaces it.
        Dim setting As DepositSaleModeSetting = clsUtilData.DepositSaleMode_ConfigSetting
        Try
            ' 1060 is the deposit product, and 1061 takes off what was deposited.
            clsUtilData.DepositSaleMode_ConfigSetting = New DepositSaleModeSetting With {.DepositProductID = 1060, .DepositToProductID = 1061}
            fe.Add("C001")
            ' The deposit row is replaced by a new one.
            Assert.True(fe.OrderModule.Deposit_AddDepositProductOrder(1, 300D, fe.Trans, resultText), resultText)
            ' The 500 deposit replaces the 300 row, leaving one deposit line: 50 + 500 = 550.
            Assert.True(fe.OrderModule.Deposit_AddDepositProductOrder(1, 500D, fe.Trans, resultText), resultText)
            Assert.Equal({"1:1:50", "1060:1:500"}, Lines(Orders(fe)))
            Assert.Equal(550D, fe.Trans.TransactionSummary.fGrandTotalPrice)

            ' What was deposited comes off: a new row, then that row updated.
            Assert.True(fe.OrderModule.Deposit_AddOrUpdateDepositToProductOrder(0, 1, 300D, fe.Trans, resultText), resultText)
            ' Looks up the id of the row just made, so the next call updates it.
            Dim usedID As Integer = CInt(fe.Rows("SELECT OrderDetailID FROM OrderDetailFront WHERE TransactionID = " & fe.Trans.TransactionID & " AND ComputerID = 1 AND ProductID = 1061").Rows(0)(0))
            ' Updating with 450 stores a price of -450: 50 + 500 − 450 = 100.
            Assert.True(fe.OrderModule.Deposit_AddOrUpdateDepositToProductOrder(usedID, 1, 450D, fe.Trans, resultText), resultText)
            Assert.Equal({"1:1:50", "1060:1:500", "1061:1:-450"}, Lines(Orders(fe)))
            Assert.Equal(100D, fe.Trans.TransactionSummary.fGrandTotalPrice)
        Finally
            clsUtilData.DepositSaleMode_ConfigSetting = setting
        End Try

        ' The orders of a paid deposit transaction, priced as the discount source says.
        Exec(fe, "INSERT INTO OrderDetail(TransactionID, ComputerID, OrderDetailID, ProductID, OrderStatusID, Amount, Price, RetailPrice, VATType, SaleMode) VALUES " &
                 "(1060, 1, 1, 1, 2, 2, 45, 50, 1, 1), (1060, 1, 2, 2, 2, 1, 35.5, 35.5, 1, 1), (1060, 1, 3, 2, 2, 1, 35.5, 35.5, 1, 1)")
        ' Marking the third row deleted leaves one tea in the result.
        Exec(fe, "UPDATE OrderDetail SET Deleted = 1 WHERE TransactionID = 1060 AND OrderDetailID = 3")
        Dim depositOrders As New List(Of Data_OrderDetail)
        ' AfterVAT uses Price, so coffee is 2 × 45 = 90 and tea 35.50. The result lists tea before
        ' coffee.
        Assert.True(fe.OrderModule.RefreshDepositTransactionOrder(1060, 1, CalculateDiscountProductBy.AfterVAT, depositOrders))
        Assert.Equal({"T002:35.5", "C001:90"}, depositOrders.Select(Function(o) o.szProductCode & ":" & o.fTotalPrice.ToString("0.##")).ToArray())
        ' BeforeVAT uses RetailPrice, so coffee is 2 × 50 = 100.
        Assert.True(fe.OrderModule.RefreshDepositTransactionOrder(1060, 1, CalculateDiscountProductBy.BeforeVAT, depositOrders))
        Assert.Equal(100D, depositOrders(1).fTotalPrice)
    End Sub

    <Fact>
    Public Sub J6_OtherProductIsAddedFromItsDialog()
        Dim fe As New FrontEnd(db)
        Dim resultText As String = "x"
        Dim message As String = ""
        Dialogs.Answer(Of frmAddOtherProduct)(Sub(f)
                                                  f.txtOtherProductName.Text = "Birthday candle"
                                                  f.txtOtherProductAmount.Text = "3"
                                                  ' No price yet: the dialog says so and stays open.
                                                  Dialogs.Answer(Of POSAuthorizeAndMessageModule.FormMessageDialog)(Sub(m)
                                                                                                                       message = m.lblMessage.Text
                                                                                                                       m.cmdOK.PerformClick()
                                                                                                                   End Sub)
                                                  ' The first submit has no price and brings the
                                                  ' message. Then price 12.50 and a comment are
                                                  ' entered, and the second submit adds 3 units.
                                                  f.xcmdSubmitOtherProduct.PerformClick()
                                                  f.txtOtherProductPrice.Text = "12.5"
                                                  f.txtOtherProductComment.Text = "blue"
                                                  f.xcmdSubmitOtherProduct.PerformClick()
                                              End Sub)
        Assert.True(fe.OrderModule.AddOtherProductInTransaction(0, 0, 0, 1, fe.Trans, resultText), resultText)
        Assert.Equal("กรุณาใส่ราคาสินค้าด้วย", message)
        ' Cancelled: nothing more and no fault.
        Dialogs.Answer(Of frmAddOtherProduct)(Sub(f) f.xcmdCancel.PerformClick())
        Assert.True(fe.OrderModule.AddOtherProductInTransaction(0, 0, 0, 1, fe.Trans, resultText), resultText)
        ' One more of the same goes onto its line; on a bill of two orders (one order's price rows are made anew).
        fe.Add("C001")
        ' Same name, price and comment, with an amount of 1, so it joins the first candle line.
        Dialogs.Answer(Of frmAddOtherProduct)(Sub(f)
                                                  f.txtOtherProductName.Text = "Birthday candle"
                                                  f.txtOtherProductAmount.Text = "1"
                                                  f.txtOtherProductPrice.Text = "12.5"
                                                  f.txtOtherProductComment.Text = "blue"
                                                  f.xcmdSubmitOtherProduct.PerformClick()
                                              End Sub)
        Assert.True(fe.OrderModule.AddOtherProductInTransaction(0, 0, 0, 1, fe.Trans, resultText), resultText)

        Dim rows As DataTable = Orders(fe)
        ' The other product is stored with ProductID 0 on one line of 3 + 1 = 4 at 12.50, and
        ' coffee stays 1 × 50.
        Assert.Equal({"0:4:12.5", "1:1:50"}, Lines(rows))
        Assert.Equal({"Birthday candle", "blue"}, {CStr(rows.Rows(0)("OtherFoodName")), CStr(rows.Rows(0)("Comment"))})
        ' 4 × 12.50 + 50 = 100.
        Assert.Equal(100D, fe.Trans.TransactionSummary.fGrandTotalPrice)
        ' The price calculation row for OrderID 1 holds 50.
        Assert.Equal(50D, CDec(fe.Rows("SELECT FoodTotalPrice FROM OrderDetailPriceCalculateTemp WHERE TransactionID = " & fe.Trans.TransactionID & " AND ComputerID = 1 AND OrderID = 1").Rows(0)(0)))
        ' After a refresh, the list shows the typed name for the other product and the same
        ' totals.
        Assert.True(fe.OrderModule.RefreshTransactionOrderAndDiscountDetail(fe.Trans))
        Assert.Equal({"Birthday candle:50", "Coffee:50"}, fe.Trans.OrderList.Select(Function(o) o.szProductName & ":" & o.fTotalPrice.ToString("0.##")).ToArray())
        Assert.Equal(100D, fe.Trans.TransactionSummary.fGrandTotalPrice)
    End Sub
End Class
