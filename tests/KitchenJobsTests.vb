Imports System.IO
Imports FrontUtil
Imports POSAuthorizeAndMessageModule
Imports POSTypeClass

''' <summary>
''' J10, J15, J17, J18 and J32 on a computer that prints to the kitchen: kitchen-process lists, submitting
''' and printing (the print jobs written into POS_PRINTJOB_FOLDER), reprints and the printer redirect.
''' Test rows use ids 3000-3999.
''' </summary>
<Collection("Database")>
Public Class KitchenJobsTests
    ''' <summary>
    ''' Shared test database from the "Database" collection; the set-up rows this class inserts go
    ''' through its own connection rather than a FrontEnd session.
    ''' </summary>
    Private ReadOnly db As TestDatabase

    Public Sub New(ByVal database As TestDatabase)
        db = database
    End Sub

    ''' <summary>A front end of computer 2 of the shipped settings, which prints to the kitchen.</summary>
    Private Function KitchenFrontEnd() As FrontEnd
        ' Sale mode 1 on computer 2, which is why every order and print-job query in this class
        ' filters on ComputerID = 2.
        Return New FrontEnd(db, 1, 2)
    End Function

    ''' <summary>The texts of the print jobs that the action writes.</summary>
    Private Shared Function NewJobs(ByVal action As Action) As List(Of String)
        ' Precondition: POS_PRINTJOB_FOLDER must be set, because CreateDirectory throws on a null
        ' path; CreateDirectory does nothing if the folder already exists.
        Dim folder As String = Environment.GetEnvironmentVariable("POS_PRINTJOB_FOLDER")
        Directory.CreateDirectory(folder)
        ' Paths present before the action are remembered, and only paths not among them are
        ' returned. Jobs left from earlier tests or rounds are ignored, and so is a job rewritten
        ' under an existing name.
        Dim before As New HashSet(Of String)(Directory.GetFiles(folder))
        action()
        ' Sorting by path gives a stable order when one action writes several jobs, and each file
        ' is read whole for the StartsWith and Contains checks.
        Return Directory.GetFiles(folder).Where(Function(f) Not before.Contains(f)).OrderBy(Function(f) f).Select(Function(f) File.ReadAllText(f)).ToList()
    End Function

    ''' <summary>Submits and prints the transaction's new orders; returns the jobs written.</summary>
    Private Shared Function Submit(ByVal fe As FrontEnd, Optional ByVal printOrder As Boolean = True, Optional ByVal refreshDiscount As Boolean = False) As List(Of String)
        Return NewJobs(Sub()
                           ' Seeded with "x" so the assertion after the call proves that the call
                           ' cleared the message rather than leaving it untouched.
                           Dim resultText As String = "x"
                           ' The staff passed in is whatever clsUtilData.POSStaffData holds at the
                           ' time, and a failure shows resultText as the assertion message.
                           Assert.True(fe.OrderModule.SubmitAndPrintProduct(printOrder, clsUtilData.POSStaffData, refreshDiscount, fe.Trans, resultText), resultText)
                           Assert.Equal("", resultText)
                       End Sub)
    End Function

    Private Shared Function OrderRows(ByVal fe As FrontEnd) As DataRow()
        ' Select() with no filter returns every row as an array, kept in the OrderDetailID order
        ' of the SQL, so index 0 is the first added order.
        Return fe.Rows("SELECT * FROM OrderDetailFront WHERE TransactionID = " & fe.Trans.TransactionID & " AND ComputerID = 2 ORDER BY OrderDetailID").Select()
    End Function

    Private Shared Function CountOf(ByVal text As String, ByVal part As String) As Integer
        ' Counts non-overlapping occurrences from the length lost by removing them. For "Coffee x
        ' Coffee" and "Coffee": 15 minus 3 leaves 12, and 12 \ 6 = 2. An empty part would divide
        ' by zero.
        Return (text.Length - text.Replace(part, "").Length) \ part.Length
    End Function

    Private Sub AddTables()
        ' INSERT IGNORE keeps this repeatable: if tables 3001 or 3002 already exist from an
        ' earlier test or run, nothing changes.
        db.DBUtil.sqlExecute("INSERT IGNORE INTO TableNo(TableID, ShopID, TableName) VALUES (3001, 1, 'A1'), (3002, 1, 'B2')", db.Conn)
    End Sub

#Region "J18 submit and print"
    <Fact>
    Public Sub SubmitAndPrintSubmitsTheNewOrdersAndPrintsThemOnce()
        Dim fe As FrontEnd = KitchenFrontEnd()
        fe.Add("C001")
        fe.Add("T002", 2)
        ' Added but unsubmitted orders carry OrderStatusID 2 in the database; the submit below
        ' must move them to 1.
        Assert.All(OrderRows(fe), Sub(r) Assert.Equal(2, CInt(r("OrderStatusID"))))
        ' The print count is read first so the later check is relative and does not depend on
        ' prints made on computer 2 by other tests.
        Dim printsBefore As Integer = fe.OrderModule.GetNumberOfPrintNoInPrintJobOrder("2")
        ' Both printOrder and refreshDiscount are True here; the later rounds use the defaults of
        ' printing without a discount refresh.
        Dim jobs As List(Of String) = Submit(fe, True, True)

        ' The submit updates the in-memory OrderList as well as the rows, so both are checked.
        Assert.All(fe.Trans.OrderList, Sub(o) Assert.Equal(1, o.iOrderStatus))
        Dim rows As DataRow() = OrderRows(fe)
        Assert.Equal(2, rows.Length)
        Assert.All(rows, Sub(r) Assert.Equal(1, CInt(r("OrderStatusID"))))
        ' PrintStatus 2 marks a printed submit; the save-only test below expects 1 for the same
        ' rows.
        Assert.All(rows, Sub(r) Assert.Equal(2, CInt(r("PrintStatus"))))
        ' Both lines go into a single job for printer 1, not one job per product.
        Dim job As String = Assert.Single(jobs)
        Assert.StartsWith("ORDER", job)
        Assert.Contains("Printer     : 1", job)
        Assert.Contains("Coffee", job)
        Assert.Contains("Tea", job)
        Assert.Equal(printsBefore + 1, fe.OrderModule.GetNumberOfPrintNoInPrintJobOrder("2"))
        ' One print-job detail row for each submitted order line of this bill on computer 2.
        Assert.Equal(2, fe.Rows("SELECT * FROM PrintJobOrderDetailFront WHERE TransactionID = " & fe.Trans.TransactionID & " AND ComputerID = 2").Rows.Count)

        ' Nothing new to submit: no second job; a computer that took no orders has no prints.
        Assert.Empty(Submit(fe))
        ' The empty second round leaves the print count where the first round put it.
        Assert.Equal(printsBefore + 1, fe.OrderModule.GetNumberOfPrintNoInPrintJobOrder("2"))
        ' Computer 3999 lies in this class's id range and never takes orders, so it has no prints.
        Assert.Equal(0, fe.OrderModule.GetNumberOfPrintNoInPrintJobOrder("3999"))

        ' An order added after the submit is a new line of its own, printed alone in the next round.
        fe.Add("C001")
        ' The new coffee becomes a third row rather than raising the amount of the already
        ' submitted coffee line.
        Assert.Equal(3, OrderRows(fe).Length)
        job = Assert.Single(Submit(fe))
        ' Only one coffee appears because the first coffee was already printed and is not printed
        ' again.
        Assert.Equal(1, CountOf(job, "Coffee"))
        Assert.DoesNotContain("Tea", job)
    End Sub

    <Fact>
    Public Sub SaveOrderSubmitsWithoutPrinting()
        Dim fe As FrontEnd = KitchenFrontEnd()
        fe.Add("C001")
        fe.Add("T002")
        ' printOrder is False: the orders are submitted but no job file is written.
        Assert.Empty(Submit(fe, False))
        Assert.All(OrderRows(fe), Sub(r) Assert.Equal(1, CInt(r("OrderStatusID"))))
        ' PrintStatus stays 1 here, where a printed submit sets 2.
        Assert.All(OrderRows(fe), Sub(r) Assert.Equal(1, CInt(r("PrintStatus"))))
        Assert.All(fe.Trans.OrderList, Sub(o) Assert.Equal(1, o.iOrderStatus))
    End Sub

    <Fact>
    Public Sub HeldOrderPrintsItsKDSSummaryAndQueuesAKDSRefresh()
        Dim fe As FrontEnd = KitchenFrontEnd()
        fe.Add("C001")
        fe.Add("T002")
        ' The orders were never submitted, yet the hold summary lists both lines, with printer 0
        ' in its header.
        Dim job As String = Assert.Single(NewJobs(Sub() fe.OrderModule.PrintKDSSummaryWhenHoldOrder(fe.Trans)))
        Assert.StartsWith("KDS SUMMARY, HOLD", job)
        Assert.Contains("Printer     : 0", job)
        Assert.Contains("Coffee", job)
        Assert.Contains("Tea", job)

        fe.OrderModule.InsertKDSRefreshDataForDisplayQueueAndSendMessage(fe.Trans.TransactionID, fe.Trans.ComputerID)
        ' Queuing the refresh writes one KDS_RefreshDisplayData row for this bill, keyed by its
        ' TransactionID and ComputerID 2.
        Dim refresh As DataTable = fe.Rows("SELECT * FROM KDS_RefreshDisplayData WHERE TransactionID = " & fe.Trans.TransactionID & " AND ComputerID = 2")
        Assert.Equal(1, refresh.Rows.Count)
        ' FromComputerID records the computer that queued the refresh, here the bill's own
        ' computer 2.
        Assert.Equal(2, CInt(refresh.Rows(0)("FromComputerID")))
    End Sub
#End Region

#Region "J32 redirect printer"
    <Fact>
    Public Sub RedirectNeedsAnAuthorisedStaffAndSendsTheKDSSummaryToThePrinter()
        ' INSERT IGNORE lets reruns keep role 3000 and staff 3000; the staff's code and password
        ' are both '3000'.
        db.DBUtil.sqlExecute("INSERT IGNORE INTO StaffRole(StaffRoleID, StaffRoleName) VALUES (3000, 'Waiter')", db.Conn)
        db.DBUtil.sqlExecute("INSERT IGNORE INTO Staffs(StaffID, StaffCode, StaffPassword, StaffFirstName, StaffLastName, StaffRoleID, Activated, Deleted) " &
                             "VALUES (3000, '3000', '3000', 'Wai', 'Ter', 3000, 1, 0)", db.Conn)
        Dim fe As FrontEnd = KitchenFrontEnd()
        fe.Add("C001")
        fe.Add("T002")
        ' The waiter becomes the logged-in staff, so setting the redirect needs someone else's
        ' authorisation.
        clsUtilData.POSStaffData = clsUtilData.RetrieveStaffDetail(fe.Session.DBUtil, fe.Session.Conn, 3000)
        Dim resultText As String = "x"
        Dim redirect As Data_RedirectPrinterTo = Nothing
        Try
            ' The waiter may not: the manager is asked for, and a cancel sets nothing.
            Dialogs.Answer(Of FormAuthorize)(Sub(f) f.cmdCancel.PerformClick())
            ' The answer is registered before the call because the dialog is modal and blocks the
            ' call; the polling timer clicks Cancel while it waits.
            Assert.False(fe.OrderModule.RedirectPrinter_SetKDSToTemporaryPrinter(3001, resultText))
            ' resultText was seeded with "x", so the empty text shows that the call cleared it on
            ' the cancel.
            Assert.Equal("", resultText)
            ' A refused redirect leaves no active redirect, so redirect stays Nothing.
            Assert.False(fe.OrderModule.RedirectPrinter_IsKDSRedirectToPrinter(redirect))

            Dialogs.Answer(Of FormAuthorize)(
                Sub(f)
                    ' These credentials belong to staff 1, as the SetStaffID check below shows;
                    ' the authoriser is recorded as the setter, not the logged-in waiter.
                    f.txtStaffCode.Text = "001"
                    f.txtPassword.Text = "1234"
                    f.cmdOK.PerformClick()
                End Sub)
            Assert.True(fe.OrderModule.RedirectPrinter_SetKDSToTemporaryPrinter(3001, resultText), resultText)
            Assert.True(fe.OrderModule.RedirectPrinter_IsKDSRedirectToPrinter(redirect))
            Assert.NotNull(redirect)
            ' The last redirect printer id is read back from the stored redirect as 3001.
            Assert.Equal(3001, fe.OrderModule.RedirectPrinter_GetLastKDSRedirectToPrinterID())
            Dim row As DataRow = fe.Rows("SELECT * FROM KDS_RedirectToPrinter WHERE IsActive = 1").Rows(0)
            Assert.Equal(1, CInt(row("SetStaffID")))

            Dim job As String = Assert.Single(NewJobs(Sub() fe.OrderModule.PrintKDSSummaryWhenHoldOrder(fe.Trans)))
            ' The hold summary now names printer 3001 where the held-order test without a redirect
            ' showed printer 0.
            Assert.Contains("Printer     : 3001", job)
            Assert.Contains("Coffee", job)

            ' Cleared: no redirect, the last printer is still told, and the waiter who cleared it is kept.
            Assert.True(fe.OrderModule.RedirectPrinter_ClearKDSTemporaryPrinter(resultText), resultText)
            Assert.False(fe.OrderModule.RedirectPrinter_IsKDSRedirectToPrinter(redirect))
            ' After the clear, the last redirect printer id still reads 3001.
            Assert.Equal(3001, fe.OrderModule.RedirectPrinter_GetLastKDSRedirectToPrinterID())
            ' ClearStaffID is the logged-in waiter, 3000, while SetStaffID held the authorising
            ' staff 1.
            Assert.Equal(3000, CInt(fe.Rows("SELECT ClearStaffID FROM KDS_RedirectToPrinter ORDER BY RedirectID DESC LIMIT 1").Rows(0)(0)))
        Finally
            ' A second clear in Finally keeps a failed assertion from leaving an active redirect
            ' for later tests; its result is ignored because the redirect may already be cleared.
            fe.OrderModule.RedirectPrinter_ClearKDSTemporaryPrinter(resultText)
        End Try
    End Sub
#End Region

#Region "J15 print change of table"
    <Fact>
    Public Sub ChangeOfTablePrintsOnlyTheSubmittedOrders()
        AddTables()
        Dim fe As FrontEnd = KitchenFrontEnd()
        fe.Add("C001")
        fe.Add("T002")
        ' Only the first coffee and the tea are submitted; the coffee added next stays
        ' unsubmitted.
        Submit(fe)
        fe.Add("C001")
        ' All three order ids are collected, including the unsubmitted third one, to show that the
        ' print leaves it out.
        Dim ids() As Integer = OrderRows(fe).Select(Function(r) CInt(r("OrderDetailID"))).ToArray()
        Dim resultText As String = "x"
        ' The logged-in staff's id, code and names are passed one by one to PrintChangeOrder.
        Dim staff As Data_StaffDetail = clsUtilData.POSStaffData

        ' An empty list has nothing to print.
        Assert.Empty(NewJobs(Sub() Assert.True(fe.OrderModule.PrintChangeOrder(fe.Trans.TransactionID, 2, 3001, 3002, 8, "", staff.iStaffID, staff.szStaffCode,
                                                                                staff.szStaffFirstName, staff.szStaffLastName, "", resultText))))

        ' The third order is not submitted yet and an unknown id is left out.
        Dim jobs As List(Of String) = NewJobs(
            Sub() Assert.True(fe.OrderModule.PrintChangeOrder(fe.Trans.TransactionID, 2, 3001, 3002, 8, String.Join(", ", ids) & ", 3999", staff.iStaffID, staff.szStaffCode,
                                                              staff.szStaffFirstName, staff.szStaffLastName, "guest moved", resultText), resultText))
        ' The ids are joined into text such as "1, 2, 3, 3999"; 3999 matches no order of this
        ' bill.
        Dim job As String = Assert.Single(jobs)
        Assert.StartsWith("ย้ายรายการทั้งหมด", job)
        ' The table line shows the from and to names inserted by AddTables, with the new table's
        ' id in brackets.
        Assert.Contains("Table       : A1->B2 (3002)", job)
        Assert.Contains("Reason      : guest moved", job)
        ' One coffee only: the unsubmitted third order is skipped even though its id was passed.
        Assert.Equal(1, CountOf(job, "Coffee"))
        Assert.Contains("Tea", job)
        ' One print-number record for function 8 shows that the call with the empty list recorded
        ' nothing.
        Assert.Equal(1, fe.Rows("SELECT * FROM OrderPrintNoRecordFront WHERE TransactionID = " & fe.Trans.TransactionID & " AND ComputerID = 2 AND FrontFunctionID = 8").Rows.Count)
    End Sub
#End Region

#Region "J10 order and process list"
    <Fact>
    Public Sub OrderAndProcessListShowsTheKitchenProcessOfEachOrder()
        ' A second bill on computer 2, submitted first, gives table 3001 another bill with orders.
        Dim other As FrontEnd = KitchenFrontEnd()
        other.Add("T002")
        other.Add("C001")
        Submit(other)
        Dim fe As FrontEnd = KitchenFrontEnd()
        fe.Add("C001", 2)
        fe.Add("T002")
        Submit(fe)
        Dim ids() As Integer = OrderRows(fe).Select(Function(r) CInt(r("OrderDetailID"))).ToArray()
        Dim otherIDs() As Integer = OrderRows(other).Select(Function(r) CInt(r("OrderDetailID"))).ToArray()
        ' The checker system's process rows at table 3001: here the coffee waits and the tea is done;
        ' at the other bill of the table the tea waits and the coffee is done.
        Dim processID As Integer = 3000 + fe.Trans.TransactionID * 4
        ' Inserts a process row at table 3001 for one order and links the order to it through
        ' OrderDetailFront.ProcessID. Status 0 is read below as waiting and 2 as done, and finish
        ' is raw SQL: NULL, a quoted literal or NOW().
        Dim process = Sub(bill As FrontEnd, orderID As Integer, amount As Integer, status As Integer, finish As String)
                          processID += 1
                          db.DBUtil.sqlExecute("INSERT INTO OrderProcessDetailFront(ProcessID, ProductLevelID, OrderDate, TransactionID, ComputerID, OrderDetailID, TableID, " &
                                               "ProductAmount, ProcessStatus, SubmitOrderDateTime, FinishDateTime) VALUES (" & processID & ", 1, CURDATE(), " &
                                               bill.Trans.TransactionID & ", 2, " & orderID & ", 3001, " & amount & ", " & status & ", NOW(), " & finish & ")", db.Conn)
                          db.DBUtil.sqlExecute("UPDATE OrderDetailFront SET ProcessID = " & processID & " WHERE TransactionID = " & bill.Trans.TransactionID &
                                               " AND ComputerID = 2 AND OrderDetailID = " & orderID, db.Conn)
                      End Sub
        ' This bill: two coffees waiting with no finish time, and the tea done at a fixed time
        ' that the assertions compare exactly.
        process(fe, ids(0), 2, 0, "NULL")
        process(fe, ids(1), 1, 2, "'2030-01-02 10:20:30'")
        ' The other bill: its tea waits and its coffee is done.
        process(other, otherIDs(0), 1, 0, "NULL")
        process(other, otherIDs(1), 1, 2, "NOW()")
        ' Both switches enable the checker path; only the static feature flag is reset in Finally,
        ' and HasCheckerSystem is set back to 0 near the end.
        clsUtilData.POSShopProperty("HasCheckerSystem") = 1
        POSDBSQLFront.POSUtilSQL.POSJobOrderToDBFeature = 1
        Try
            Dim list As List(Of Data_OrderAndProcessDetail) = Nothing
            ' The last argument False keeps the list to this bill at table 3001.
            Assert.True(fe.OrderModule.GetTransactionOrderAndProcessList(fe.Trans.TransactionID, 2, True, 3001, False, list))
            Assert.Equal(2, list.Count)
            Dim coffee As Data_OrderAndProcessDetail = list.Single(Function(o) o.OrderID = ids(0))
            Dim tea As Data_OrderAndProcessDetail = list.Single(Function(o) o.OrderID = ids(1))
            Assert.Equal("Coffee", coffee.ProductName)
            Assert.Equal("C001", coffee.ProductCode)
            Assert.Equal(2D, coffee.Amount)
            Assert.Equal(50D, coffee.PricePerUnit)
            ' Submit and print times come from the submit, while the waiting coffee's NULL finish
            ' time reads back as Date.MinValue.
            Assert.NotEqual(Date.MinValue, coffee.SubmitDateTime)
            Assert.Equal(1, coffee.OrderStatusID)
            Assert.Equal(0, coffee.ProcessStatus)
            Assert.Equal(Date.MinValue, coffee.FinishDateTime)
            Assert.NotEqual(Date.MinValue, coffee.PrintDateTime)
            Assert.Equal("Tea", tea.ProductName)
            Assert.Equal(2, tea.ProcessStatus)
            Assert.Equal(New Date(2030, 1, 2, 10, 20, 30), tea.FinishDateTime)

            ' With the table's other bills: the other bill's waiting order comes first, its done one not at all.
            Assert.True(fe.OrderModule.GetTransactionOrderAndProcessList(fe.Trans.TransactionID, 2, True, 3001, True, list))
            ' Three entries: the other bill's waiting tea plus this bill's two orders; the other
            ' bill's done coffee is left out.
            Assert.Equal(3, list.Count)
            Assert.Equal(other.Trans.TransactionID, list(0).TransactionID)
            Assert.Equal(otherIDs(0), list(0).OrderID)
            Assert.All(list.Skip(1), Sub(o) Assert.Equal(fe.Trans.TransactionID, o.TransactionID))

            ' Unprocessed amount of the seat (0): the two coffees; another seat has none.
            Assert.Equal(2, fe.OrderModule.GetCurrentNoProcessOrderForTableBarCodeID(fe.Trans.TransactionID, 2, 0, True))
            ' With 3001 as the seat, no unprocessed amount is found.
            Assert.Equal(0, fe.OrderModule.GetCurrentNoProcessOrderForTableBarCodeID(fe.Trans.TransactionID, 2, 3001, True))

            ' Without a checker system there are no process rows: every order counts as in process (1).
            clsUtilData.POSShopProperty("HasCheckerSystem") = 0
            ' Table 0 with the checker system off: the process rows are ignored and each order
            ' reports status 1.
            Assert.True(fe.OrderModule.GetTransactionOrderAndProcessList(fe.Trans.TransactionID, 2, True, 0, False, list))
            Assert.All(list, Sub(o) Assert.Equal(1, o.ProcessStatus))
        Finally
            ' The static feature flag is shared by every later test, so it is reset even when an
            ' assertion fails.
            POSDBSQLFront.POSUtilSQL.POSJobOrderToDBFeature = 0
        End Try
    End Sub
#End Region

#Region "J17 reprint"
    <Fact>
    Public Sub ReprintShowsThePrintedOrdersAndReprintsTheChosenOnes()
        Dim fe As FrontEnd = KitchenFrontEnd()
        fe.Add("C001")
        fe.Add("T002")
        ' Only the first coffee and the tea are printed; the three coffees added next are
        ' unprinted and so are not offered for reprint.
        Submit(fe)
        fe.Add("C001", 3)
        Dim shown As New List(Of String)

        ' Nothing chosen: OK closes without a print.
        Dialogs.Answer(Of frmReprintOrder)(Sub(f) f.xcmdOk.PerformClick())
        ' ReprintOrder blocks on the modal form; with nothing chosen, OK writes no job file.
        Assert.Empty(NewJobs(Sub() fe.OrderModule.ReprintOrder(fe.Trans, "paper jam", 1)))

        Dialogs.Answer(Of frmReprintOrder)(
            Sub(f)
                For Each r As XPTable.Models.Row In f.xptPrintedOrderDetail.TableModel.Rows
                    ' Cells(1) holds the product name of each printed line, giving Coffee then
                    ' Tea.
                    shown.Add(r.Cells(1).Text)
                Next
                ' Clicks row 1 (tea) at column 3, which moves it into the reprint table; the next
                ' line then records "1 Tea" from the count and Cells(2).
                Dialogs.ClickCell(f.xptPrintedOrderDetail, 1, 3)
                shown.Add(f.xptReprintOrderDetail.TableModel.Rows.Count & " " & f.xptReprintOrderDetail.TableModel.Rows(0).Cells(2).Text)
                f.xcmdOk.PerformClick()
            End Sub)
        ' Only tea was chosen, so the single job holds tea and no coffee.
        Dim job As String = Assert.Single(NewJobs(Sub() Assert.True(fe.OrderModule.ReprintOrder(fe.Trans, "paper jam", 1))))
        Assert.Equal({"Coffee", "Tea", "1 Tea"}, shown.ToArray())
        Assert.StartsWith("REPRINT ORDER", job)
        Assert.Contains("Tea", job)
        Assert.DoesNotContain("Coffee", job)
        Assert.Contains("Reason      : paper jam", job)
        ' FrontFunctionID 14 records reprints; one row shows that the first, empty OK recorded
        ' nothing.
        Assert.Equal(1, fe.Rows("SELECT * FROM OrderPrintNoRecordFront WHERE TransactionID = " & fe.Trans.TransactionID & " AND ComputerID = 2 AND FrontFunctionID = 14").Rows.Count)
    End Sub

    <Fact>
    Public Sub ReprintHidesOrdersPrintedOnlyOnCheckerPrinters()
        ' Product 3001, Soup, coded K3001, prints to printer '3001'. INSERT IGNORE and the NOT
        ' EXISTS guard on its price keep reruns from adding duplicates.
        db.DBUtil.sqlExecute("INSERT IGNORE INTO Products(ProductID, ProductCode, ProductBarCode, ProductName, ProductDeptID, ProductTypeID, ProductSet, VATType, " &
                             "HasServiceCharge, PrinterID, DiscountAllow, SaleMode1) VALUES (3001, 'K3001', 'K3001', 'Soup', 1, 1, 0, 1, 1, '3001', 1, 1)", db.Conn)
        db.DBUtil.sqlExecute("INSERT INTO ProductPrice(ProductID, SaleMode, ProductPrice, FromDate, ToDate, MainPrice) SELECT 3001, 1, 60, '2000-01-01', '2099-12-31', 1 " &
                             "FROM DUAL WHERE NOT EXISTS (SELECT 1 FROM ProductPrice WHERE ProductID = 3001)", db.Conn)
        ' Marks printer '3001' as a checker printer for computer 1; the Finally block deletes the
        ' row again.
        db.DBUtil.sqlExecute("INSERT IGNORE INTO CheckerAccessPrinter(ComputerID, PrinterID) VALUES (1, '3001')", db.Conn)
        Try
            Dim fe As FrontEnd = KitchenFrontEnd()
            fe.Add("C001")
            fe.Add("K3001")
            Submit(fe)
            ' Orders are not printed when the checker makes their process: what went only to a checker printer is not offered.
            clsUtilData.POSShopProperty("HasCheckerSystem") = 1
            ' Both properties are set only after the submit, so they affect the reprint list and
            ' not how the orders were first printed.
            clsUtilData.POSShopProperty("NotPrintOrderWhenCreateOrderProcess") = 1
            Dim shown As New List(Of String)
            Dialogs.Answer(Of frmReprintOrder)(
                Sub(f)
                    For Each r As XPTable.Models.Row In f.xptPrintedOrderDetail.TableModel.Rows
                        shown.Add(r.Cells(1).Text)
                    Next
                    ' Cancel closes the form without printing, so no job is written.
                    f.xcmdCancel.PerformClick()
                End Sub)
            Assert.Empty(NewJobs(Sub() fe.OrderModule.ReprintOrder(fe.Trans, "", 1)))
            ' The soup went only to checker printer 3001, so only coffee is offered.
            Assert.Equal({"Coffee"}, shown.ToArray())
        Finally
            db.DBUtil.sqlExecute("DELETE FROM CheckerAccessPrinter WHERE ComputerID = 1 AND PrinterID = '3001'", db.Conn)
        End Try
    End Sub

    <Fact>
    Public Sub ReprintSummaryPrintsTheLastOrderRoundWithPrices()
        Dim fe As FrontEnd = KitchenFrontEnd()
        fe.Add("C001")
        fe.Add("T002")
        Submit(fe)
        ' Program property 44 shows the summary reprint button.
        clsUtilData.POSProgramPropertyList.Select("ProgramPropertyID = 44")(0)("PropertyValue") = 1
        ' Starts at -1 so that a dialog left unanswered leaves a value the count assertion
        ' rejects.
        Dim rounds As Integer = -1
        Dim items As New List(Of String)
        ' Answers are matched by form type, so registration order does not matter. The reprint
        ' form opens first, its summary-price button opens this summary form, whose OK gives the
        ' single job, and the reprint form is then cancelled.
        Dialogs.Answer(Of frmReprintOrderSummary)(
            Sub(f)
                rounds = f.xptOrderSubmitTime.TableModel.Rows.Count
                For Each item As ListViewItem In f.lvwOrderDetail.Items
                    items.Add(item.Text)
                Next
                f.xcmdOk.PerformClick()
            End Sub)
        Dialogs.Answer(Of frmReprintOrder)(
            Sub(f)
                f.xcmdReprintJobOrderSummaryPrice.PerformClick()
                f.xcmdCancel.PerformClick()
            End Sub)
        Dim job As String = Assert.Single(NewJobs(Sub() fe.OrderModule.ReprintOrder(fe.Trans, "", 1)))
        ' One submit so far gives one round in the submit-time table.
        Assert.Equal(1, rounds)
        Assert.Equal({"Coffee", "Tea"}, items.ToArray())
        Assert.StartsWith("ORDER SUMMARY, ROUND 1", job)
        Assert.Contains("Coffee", job)
        Assert.Contains("Total", job)
    End Sub

    <Fact>
    Public Sub KDSJumpPutsTheTickedOrderFirstInTheKitchenDisplay()
        Dim fe As FrontEnd = KitchenFrontEnd()
        ' A KDS shop whose eat-in orders go to the kitchen display when they are added, from a computer that
        ' prints and sends to the display both (3).
        clsUtilData.POSShopProperty("HasCheckerSystem") = 3
        ' These property changes are made before the adds, so the adds already see them.
        clsUtilData.POSComputerProperty("PrintToKitchen") = 3
        ' With InsertKDSWhenAddOrder on for sale mode 1, each add writes its own
        ' KDS_OrderProcessDetailFront row without a submit.
        clsUtilData.POSKDSSaleModeProperty.Select("SaleMode = 1")(0)("InsertKDSWhenAddOrder") = 1
        fe.Add("C001")
        fe.Add("T002")
        Dim kds As DataTable = fe.Rows("SELECT * FROM KDS_OrderProcessDetailFront WHERE TransactionID = " & fe.Trans.TransactionID & " AND ComputerID = 2 ORDER BY OrderDetailID")
        Assert.Equal(2, kds.Rows.Count)
        ' Rows are ordered by OrderDetailID, so row 1 is the tea, the second order added.
        Dim teaID As Integer = CInt(kds.Rows(1)("OrderDetailID"))
        Dim shown As New List(Of String)

        Dialogs.Answer(Of frmKDSJumpToFirstOrder)(
            Sub(f)
                For Each item As ListViewItem In f.lvwOrderDetail.Items
                    shown.Add(item.SubItems(1).Text)
                Next
                ' OK with nothing ticked does nothing.
                f.xcmdOk.PerformClick()
                ' The first OK has to leave the form open for this tick; Items(1) is the tea,
                ' matching teaID.
                f.lvwOrderDetail.Items(1).Checked = True
                f.xcmdOk.PerformClick()
            End Sub)
        Dialogs.Answer(Of frmReprintOrder)(
            Sub(f)
                ' The button is made visible and clicked to open the jump form, which the answer
                ' above then handles.
                f.MyXPButton1.Visible = True
                f.MyXPButton1.PerformClick()
                f.xcmdCancel.PerformClick()
            End Sub)
        ' "VIP" is passed as the reason and ends up as ReasonText in the move history.
        fe.OrderModule.ReprintOrder(fe.Trans, "VIP", 1)

        Assert.Equal({"Coffee", "Tea"}, shown.ToArray())
        ' Reads the first KDS row across all of today's transactions by DisplayOrdering, then id;
        ' the jump must have put this bill's tea ahead of every other order of the day.
        Dim first As DataRow = fe.Rows("SELECT k.* FROM KDS_OrderProcessDetailFront k, OrderTransactionFront ot WHERE k.TransactionID = ot.TransactionID " &
                                       "AND k.ComputerID = ot.ComputerID AND ot.SaleDate = CURDATE() ORDER BY k.DisplayOrdering, k.OrderDetailID LIMIT 1").Rows(0)
        Assert.Equal(fe.Trans.TransactionID, CInt(first("TransactionID")))
        Assert.Equal(teaID, CInt(first("OrderDetailID")))
        ' The jump is logged as one move-history row from this bill, with the tea as
        ' ToOrderDetailID.
        Dim history As DataTable = fe.Rows("SELECT * FROM HistoryOfMoveOrderDetail WHERE FromTransactionID = " & fe.Trans.TransactionID & " AND FromComputerID = 2")
        Assert.Equal(1, history.Rows.Count)
        Assert.Equal(teaID, CInt(history.Rows(0)("ToOrderDetailID")))
        Assert.Equal("VIP", history.Rows(0)("ReasonText"))
    End Sub
#End Region

End Class
