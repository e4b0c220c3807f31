Imports POSTypeClass
Imports POSAuthorizeAndMessageModule
Imports System.Drawing

''' <summary>
''' J25-J27: the discount dialogs, answered by clicking their buttons. Each test inserts its own members, staff,
''' promotions, coupons, vouchers, buttons and packages (ids 4000-4999); they are removed again after each test.
''' </summary>
<Collection("Database")>
Public Class DiscountDialogJobsTests
    Implements IDisposable

    ''' <summary>
    ''' Shared database fixture handed in by the "Database" collection. Dispose uses it for cleanup
    ''' and every FrontEnd is built on it, so all tests in this class work against one connection
    ''' and one schema.
    ''' </summary>
    Private ReadOnly db As TestDatabase

    ''' <summary>
    ''' xUnit builds a fresh instance for every test and passes in the collection fixture, so the
    ''' cleanup in Dispose runs once after each test.
    ''' </summary>
    Public Sub New(ByVal database As TestDatabase)
        db = database
    End Sub

    ''' <summary>
    ''' Runs after each test, whether it passed or failed, so a failed assertion still leaves the id
    ''' range empty for the next test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Deletes every row in the 4000-4999 id range that the helpers and tests insert, in a
        ' fixed order. The package component and detail rows are found through a subquery on
        ' MemberPromotionPackage, so those two deletes must run before MemberPromotionPackage
        ' itself is emptied. If that order were swapped, the subquery would find no packages and
        ' the rows would be left behind.
        For Each sql As String In {
            "DELETE FROM Members WHERE MemberID BETWEEN 4000 AND 4999", "DELETE FROM MemberGroup WHERE MemberGroupID BETWEEN 4000 AND 4999",
            "DELETE FROM Staffs WHERE StaffID BETWEEN 4000 AND 4999", "DELETE FROM StaffRole WHERE StaffRoleID BETWEEN 4000 AND 4999",
            "DELETE FROM StaffPermission WHERE StaffRoleID BETWEEN 4000 AND 4999",
            "DELETE FROM PromotionPriceGroup WHERE PriceGroupID BETWEEN 4000 AND 4999", "DELETE FROM PromotionLink WHERE PriceGroupID BETWEEN 4000 AND 4999",
            "DELETE FROM PromotionShopLink WHERE PriceGroupID BETWEEN 4000 AND 4999", "DELETE FROM PromotionDiscount WHERE PriceGroupID BETWEEN 4000 AND 4999",
            "DELETE FROM VoucherDetail WHERE VoucherTypeID BETWEEN 4000 AND 4999", "DELETE FROM VoucherRange WHERE VoucherTypeID BETWEEN 4000 AND 4999",
            "DELETE FROM Vouchers WHERE VoucherTypeID BETWEEN 4000 AND 4999", "DELETE FROM DiscountButton WHERE ID BETWEEN 4000 AND 4999",
            "DELETE FROM MemberPromotionPackageSetting WHERE PromotionPackageID BETWEEN 4000 AND 4999",
            "DELETE FROM MemberPromotionPackageMemberGroupSetting WHERE PromotionPackageID BETWEEN 4000 AND 4999",
            "DELETE FROM MemberPromotionPackageComponentSetting WHERE PromotionPackageID BETWEEN 4000 AND 4999",
            "DELETE FROM MemberPromotionPackageComponent WHERE PackageID IN (SELECT PackageID FROM MemberPromotionPackage WHERE MemberID BETWEEN 4000 AND 4999)",
            "DELETE FROM MemberPromotionPackageDetail WHERE PackageID IN (SELECT PackageID FROM MemberPromotionPackage WHERE MemberID BETWEEN 4000 AND 4999)",
            "DELETE FROM MemberPromotionPackage WHERE MemberID BETWEEN 4000 AND 4999"}
            ' Each statement runs on its own. A range that holds no rows deletes nothing, so a
            ' test that inserted only part of the data cleans up the same way.
            db.DBUtil.sqlExecute(sql, db.Conn)
        Next
        ' The two package tests switch this global flag on. It is put back to 0 here so that later
        ' tests open the discount dialogs without the package feature.
        FrontUtil.clsUtilData.POSMemberPromotionPackageFeature = 0
    End Sub

    ''' <summary>Clicks a button and answers the message that the click shows, giving back its text.</summary>
    Private Shared Function ClickAndReadMessage(ByVal button As Button) As String
        ' Filled by the answer handler while the click is still running, then returned once the
        ' modal message has been closed.
        Dim message As String = Nothing
        ' The answer is registered before the click because the click shows the message dialog
        ' modally. A handler added afterwards would never see it, and the test would block on the
        ' open dialog.
        Dialogs.Answer(Of FormMessageDialog)(Sub(m)
                                                 message = m.lblMessage.Text
                                                 m.cmdOK.PerformClick()
                                             End Sub)
        ' The message appears during this call. The handler copies its label text and presses OK,
        ' so PerformClick returns with the message already read.
        button.PerformClick()
        Return message
    End Function

    ''' <summary>
    ''' Reads the per-line discount rows with TypeID 6 for the current transaction, sorted by
    ''' OrderDetailID. The other-discount tests expect coffee first and tea second.
    ''' </summary>
    Private Shared Function OtherDiscountRows(ByVal fe As FrontEnd) As DataTable
        Return fe.Rows("SELECT OrderDetailID, DiscountPrice FROM OrderPromotionDiscountDetailFront WHERE TypeID = 6 AND TransactionID = " & fe.Trans.TransactionID & " ORDER BY OrderDetailID")
    End Function

    <Fact>
    Public Sub OtherDiscountByPercentIsAppliedAfterATooLargePercent()
        ' Each test opens a new sale. Coffee (C001) and tea (T002) are added, and the totals the
        ' tests assert give them 50 and 35.50, or 85.50 together.
        Dim fe As New FrontEnd(db)
        fe.Add("C001")
        fe.Add("T002")
        Dim shownTotal As String = ""
        Dim message As String = ""
        Dim resultText As String = ""
        ' The handler is only registered here. The form is opened by DiscountDialog further down,
        ' which runs this code while the form is showing.
        Dialogs.Answer(Of frmOtherDiscount)(
            Sub(f)
                ' Read before any discount is applied, so it shows the undiscounted 85.50.
                shownTotal = f.lblSalePrice.Text
                ' Switches the dialog to percent entry before the percent box is filled in.
                f.cmdOtherPercentDiscount.PerformClick()
                ' 150 % is over the limit, so adding it shows a message instead of applying a
                ' discount. The test only checks that the message mentions 100.
                f.txtOtherPercentDiscount.Text = "150"
                message = ClickAndReadMessage(f.cmdAddOtherDiscount)
                ' After the refused 150 %, a valid 10 % is entered and added without any message.
                ' This shows that the refusal left the dialog usable.
                f.txtOtherPercentDiscount.Text = "10"
                f.cmdAddOtherDiscount.PerformClick()
                ' Closing with Cancel still keeps the discount already added. The assertions below
                ' find it both on the transaction and in the database.
                f.cmdCancel.PerformClick()
            End Sub)
        Dim trans As Data_TransactionDetail = fe.Trans
        ' Opens the other-discount dialog for staff 1 and returns true. On failure resultText
        ' holds the reason and is shown as the assertion message.
        Assert.True(fe.OrderModule.DiscountDialog(DiscountType.Other, 1, trans, resultText), resultText)
        Assert.Equal("85.50", shownTotal)
        Assert.Contains("100", message)
        ' Each line's discount is rounded to whole baht: 5 on 50 and 4 on 35.50.
        Assert.Equal(10D, trans.TransactionDiscountDetail.OtherPercentDiscount)
        ' 85.50 less the rounded line discounts of 5 and 4 gives 76.50.
        Assert.Equal(76.5D, trans.TransactionSummary.fGrandTotalPrice)
        Dim rows As DataTable = OtherDiscountRows(fe)
        Assert.Equal(2, rows.Rows.Count)
        ' Rows come sorted by OrderDetailID, so row 0 is the coffee (5 off 50) and row 1 is the
        ' tea (4 off 35.50).
        Assert.Equal(5D, CDec(rows.Rows(0)("DiscountPrice")))
        Assert.Equal(4D, CDec(rows.Rows(1)("DiscountPrice")))
        ' The percent is also saved on the transaction header, not only held in memory.
        Assert.Equal(10D, CDec(fe.Rows("SELECT OtherPercentDiscount FROM OrderTransactionFront WHERE TransactionID = " & trans.TransactionID).Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub OtherDiscountByAmountIsShownAgainAndCleared()
        ' Uses the same two lines, 85.50 in total, so a 20 baht amount leaves 65.50.
        Dim fe As New FrontEnd(db)
        fe.Add("C001")
        fe.Add("T002")
        Dim resultText As String = ""
        Dim trans As Data_TransactionDetail = fe.Trans
        Dialogs.Answer(Of frmOtherDiscount)(
            Sub(f)
                f.cmdOtherAmountDiscount.PerformClick()
                f.txtOtherAmountDiscount.Text = "20"
                ' The amount is added on the first opening. Only the sum of the line rows is
                ' checked, not how the 20 baht is split between coffee and tea.
                f.cmdAddOtherDiscount.PerformClick()
                f.cmdCancel.PerformClick()
            End Sub)
        Assert.True(fe.OrderModule.DiscountDialog(DiscountType.Other, 1, trans, resultText), resultText)
        Assert.Equal(20D, trans.TransactionDiscountDetail.OtherAmountDiscount)
        Assert.Equal(65.5D, trans.TransactionSummary.fGrandTotalPrice)
        Assert.Equal(20D, OtherDiscountRows(fe).Rows.Cast(Of DataRow)().Sum(Function(r) CDec(r("DiscountPrice"))))

        Dim shownAmount As String = ""
        Dim shownTotal As String = ""
        ' The second opening checks that the saved amount is loaded back into the box. Clear then
        ' removes it before Cancel.
        Dialogs.Answer(Of frmOtherDiscount)(
            Sub(f)
                shownAmount = f.txtOtherAmountDiscount.Text
                f.cmdClearDiscount.PerformClick()
                ' Read after Clear, so it shows the undiscounted 85.50 again.
                shownTotal = f.lblSalePrice.Text
                f.cmdCancel.PerformClick()
            End Sub)
        Assert.True(fe.OrderModule.DiscountDialog(DiscountType.Other, 1, trans, resultText), resultText)
        Assert.Equal("20", shownAmount)
        Assert.Equal("85.50", shownTotal)
        ' Clearing sets the amount back to 0 in memory, deletes every TypeID 6 line row, and
        ' zeroes the header column; the next asserts check all three.
        Assert.Equal(0D, trans.TransactionDiscountDetail.OtherAmountDiscount)
        Assert.Equal(85.5D, trans.TransactionSummary.fGrandTotalPrice)
        Assert.Equal(0, OtherDiscountRows(fe).Rows.Count)
        Assert.Equal(0D, CDec(fe.Rows("SELECT OtherAmountDiscount FROM OrderTransactionFront WHERE TransactionID = " & trans.TransactionID).Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub OtherDiscountOfOneProductIsAppliedAfterAnAmountBelowItsMinimumAndCleared()
        ' The each-product screen discounts a single line. Here it is the coffee at 50.
        Dim fe As New FrontEnd(db)
        fe.Add("C001")
        fe.Add("T002")
        Dim resultText As String = ""
        Dim trans As Data_TransactionDetail = fe.Trans
        Dim message As String = ""
        Dim shown As New List(Of String)
        Dialogs.Answer(Of frmOtherDiscount)(
            Sub(f)
                ' Opens the nested each-product dialog. Its handler is registered inside the outer
                ' one so that it runs while the outer form is open.
                f.cmdEachProductOtherDiscount.PerformClick()
                Dialogs.Answer(Of frmEachProductOtherDiscount)(
                    Sub(e)
                        ' The coffee line's price before any discount, 50.00.
                        shown.Add(e.txtTotalPrice.Text)
                        e.cmdOtherAmountDiscount.PerformClick()
                        ' 60 is more than the coffee's 50, so the calculate button shows a
                        ' message. The test only checks that the message contains "0.00".
                        e.txtOtherAmountDiscount.Text = "60"
                        message = ClickAndReadMessage(e.cmdCalculateOtherDiscount)
                        e.cmdOtherPercentDiscount.PerformClick()
                        ' 20 % of 50 is 10, so the line's sale price becomes 40.00.
                        e.txtOtherPercentDiscount.Text = "20"
                        e.cmdCalculateOtherDiscount.PerformClick()
                        shown.Add(e.txtSalePrice.Text)
                        e.cmdCancel.PerformClick()
                    End Sub)
                ' Clicking column 6 of the first order row opens the each-product dialog answered
                ' above. The outer label then shows 40 + 35.50 = 75.50.
                Dialogs.ClickCell(f.xptDisplayOrderDetail, 0, 6)
                shown.Add(f.lblSalePrice.Text)
                f.cmdCancel.PerformClick()
            End Sub)
        Assert.True(fe.OrderModule.DiscountDialog(DiscountType.Other, 1, trans, resultText), resultText)
        ' In the order read: coffee before (50.00), coffee after 20 % (40.00), and the whole sale
        ' (75.50).
        Assert.Equal({"50.00", "40.00", "75.50"}, shown.ToArray())
        Assert.Contains("0.00", message)
        Assert.True(trans.TransactionDiscountDetail.HasEachProductDiscount)
        Assert.Equal(75.5D, trans.TransactionSummary.fGrandTotalPrice)
        ' Each-product discounts are kept in their own temp table, one row per discounted line.
        ' They are not kept in the promotion discount rows the other tests read.
        Dim rows As DataTable = fe.Rows("SELECT OrderDetailID, EachProductDiscountPercent, EachProductOtherDiscount FROM OrderDetailPriceOtherDiscountTemp WHERE TransactionID = " & trans.TransactionID)
        Assert.Equal(1, rows.Rows.Count)
        Assert.Equal(20D, CDec(rows.Rows(0)("EachProductDiscountPercent")))

        ' The second opening reads back the saved 20 %, clears it, and checks that the sale
        ' returns to 85.50.
        Dialogs.Answer(Of frmOtherDiscount)(
            Sub(f)
                Dialogs.Answer(Of frmEachProductOtherDiscount)(
                    Sub(e)
                        shown.Add(e.txtOtherPercentDiscount.Text)
                        e.cmdClearDiscount.PerformClick()
                        e.cmdCancel.PerformClick()
                    End Sub)
                Dialogs.ClickCell(f.xptDisplayOrderDetail, 0, 6)
                shown.Add(f.lblSalePrice.Text)
                f.cmdCancel.PerformClick()
            End Sub)
        Assert.True(fe.OrderModule.DiscountDialog(DiscountType.Other, 1, trans, resultText), resultText)
        ' The first three entries come from the first opening, so only the two added in this
        ' second opening are compared.
        Assert.Equal({"20", "85.50"}, shown.Skip(3).ToArray())
        Assert.Equal(85.5D, trans.TransactionSummary.fGrandTotalPrice)
        ' Clearing deletes the line's row from the temp table, so nothing is left for the
        ' transaction.
        Assert.Equal(0, fe.Rows("SELECT * FROM OrderDetailPriceOtherDiscountTemp WHERE TransactionID = " & trans.TransactionID).Rows.Count)
    End Sub

    ''' <summary>
    ''' Member group 4001 (member M4001, and M4002 whose card has expired) and staff role 4001 (staff S4001),
    ''' each with a 10 % promotion on coffee only.
    ''' </summary>
    Private Sub AddMemberAndStaffPromotions()
        ' Group 4001 holds both members. M4002's expiration date is long past, while M4001 has
        ' none. Price groups 4001 (TypeID 1) and 4002 (TypeID 3) both link to id 4001 and discount
        ' product 1 only, so only the coffee line gets 5 off.
        For Each sql As String In {
            "INSERT INTO MemberGroup(MemberGroupID, MemberGroupName) VALUES (4001, 'Gold')",
            "INSERT INTO Members(MemberID, MemberCode, MemberFirstName, MemberLastName, MemberGroupID, MemberExpiration, Activated, Deleted) VALUES " &
                "(4001, 'M4001', 'Ann', 'Lee', 4001, NULL, 1, 0), (4002, 'M4002', 'Bob', 'Old', 4001, '2001-01-01', 1, 0)",
            "INSERT INTO StaffRole(StaffRoleID, StaffRoleName) VALUES (4001, 'Waiter')",
            "INSERT INTO Staffs(StaffID, StaffCode, StaffPassword, StaffFirstName, StaffLastName, StaffRoleID, Activated, Deleted) VALUES (4001, 'S4001', '4001', 'Sam', 'Cook', 4001, 1, 0)",
            "INSERT INTO PromotionPriceGroup(PriceGroupID, TypeID, PromotionPriceName, AmountType, PercentDiscount, AllowOtherPromo, PriceFromDate, Activated, Deleted) VALUES " &
                "(4001, 1, 'Member 10%', 0, 10, 1, '2000-01-01', 1, 0), (4002, 3, 'Staff 10%', 0, 10, 1, '2000-01-01', 1, 0)",
            "INSERT INTO PromotionLink(PriceGroupID, LinkID) VALUES (4001, 4001), (4002, 4001)",
            "INSERT INTO PromotionDiscount(PriceGroupID, ProductID, SaleMode) VALUES (4001, 1, 0), (4002, 1, 0)"}
            ' Every statement inserts fixed ids. Running the helper twice in one test would clash
            ' with rows already there, so each test calls it at most once (AddFastDiscountButtons
            ' calls it for its caller).
            db.DBUtil.sqlExecute(sql, db.Conn)
        Next
    End Sub

    ''' <summary>
    ''' Per-line promotion rows of one TypeID for the current transaction. The tests pass 1 for
    ''' member, 3 for staff, 4 for coupon and 5 for voucher, the same TypeID values the helpers give
    ''' their price groups.
    ''' </summary>
    Private Shared Function DiscountRows(ByVal fe As FrontEnd, ByVal typeID As Integer) As DataTable
        Return fe.Rows("SELECT OrderDetailID, PriceGroupID, DiscountPrice FROM OrderPromotionDiscountDetailFront WHERE TypeID = " & typeID & " AND TransactionID = " & fe.Trans.TransactionID & " ORDER BY OrderDetailID")
    End Function

    <Fact>
    Public Sub MemberDiscountIsAppliedAfterAnExpiredCardAndCleared()
        ' Inserted before the FrontEnd is built, so the member and promotion rows already exist
        ' when the sale starts.
        AddMemberAndStaffPromotions()
        Dim fe As New FrontEnd(db)
        fe.Add("C001")
        fe.Add("T002")
        Dim resultText As String = ""
        Dim trans As Data_TransactionDetail = fe.Trans
        Dim message As String = ""
        Dim shown As New List(Of String)
        Dialogs.Answer(Of frmMemberStaffDiscount)(
            Sub(f)
                ' M4002 is found, but its card date is in the past, so the submit is refused with
                ' a message. No discount is applied.
                f.txtMemberStaffCode.Text = "M4002"
                message = ClickAndReadMessage(f.cmdSubmitDiscount)
                ' A second submit with M4001 then succeeds in the same dialog. This shows the
                ' refusal left no state behind.
                f.txtMemberStaffCode.Text = "M4001"
                f.cmdSubmitDiscount.PerformClick()
                ' Name, group and sale total together. The name joins first and last with two
                ' spaces, and the total is 85.50 less 5 off coffee, giving 80.50.
                shown.Add(f.txtMemberStaffName.Text & "/" & f.txtMemberStaffGroup.Text & "/" & f.lblSalePrice.Text)
                ' Column 5 of the coffee row holds that line's member discount, 5.00.
                shown.Add(f.lvwDisplayOrderDetail.Items(0).SubItems(5).Text)
                f.cmdCancel.PerformClick()
            End Sub)
        Assert.True(fe.OrderModule.DiscountDialog(DiscountType.Member, 1, trans, resultText), resultText)
        Assert.Contains("หมดอายุ", message)
        Assert.Equal({"Ann  Lee/Gold/80.50", "5.00"}, shown.ToArray())
        ' The discount is recorded by member id, not by price group id. Both happen to be 4001
        ' here, so the header check below cannot tell them apart.
        Assert.Equal(4001, trans.TransactionDiscountDetail.MemberDiscountID)
        Assert.Equal(80.5D, trans.TransactionSummary.fGrandTotalPrice)
        Dim rows As DataTable = DiscountRows(fe, 1)
        Assert.Equal(1, rows.Rows.Count)
        Assert.Equal(4001, CInt(rows.Rows(0)("PriceGroupID")))
        Assert.Equal(5D, CDec(rows.Rows(0)("DiscountPrice")))
        Assert.Equal(4001, CInt(fe.Rows("SELECT MemberDiscountID FROM OrderTransactionFront WHERE TransactionID = " & trans.TransactionID).Rows(0)(0)))

        ' Reopening shows the applied member's code. Clearing removes the member discount from
        ' memory, from the line rows and from the header.
        Dialogs.Answer(Of frmMemberStaffDiscount)(
            Sub(f)
                shown.Add(f.txtMemberStaffCode.Text)
                f.cmdClearDiscount.PerformClick()
                f.cmdCancel.PerformClick()
            End Sub)
        Assert.True(fe.OrderModule.DiscountDialog(DiscountType.Member, 1, trans, resultText), resultText)
        ' Entries 0 and 1 come from the first opening, so index 2 is the code read back on
        ' reopening.
        Assert.Equal("M4001", shown(2))
        Assert.Equal(0, trans.TransactionDiscountDetail.MemberDiscountID)
        Assert.Equal(85.5D, trans.TransactionSummary.fGrandTotalPrice)
        Assert.Equal(0, DiscountRows(fe, 1).Rows.Count)
        Assert.Equal(0, CInt(fe.Rows("SELECT MemberDiscountID FROM OrderTransactionFront WHERE TransactionID = " & trans.TransactionID).Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub StaffDiscountIsAppliedAfterAnUnknownCode()
        AddMemberAndStaffPromotions()
        Dim fe As New FrontEnd(db)
        fe.Add("C001")
        fe.Add("T002")
        Dim resultText As String = ""
        Dim trans As Data_TransactionDetail = fe.Trans
        Dim message As String = ""
        Dim shown As String = ""
        Dialogs.Answer(Of frmMemberStaffDiscount)(
            Sub(f)
                ' A code that matches no staff or member is refused with a message, and the dialog
                ' stays open for the next code.
                f.txtMemberStaffCode.Text = "NOBODY"
                message = ClickAndReadMessage(f.cmdSubmitDiscount)
                ' The same dialog handles both members and staff. The code alone decides which one
                ' is found, since DiscountDialog is called with DiscountType.Staff.
                f.txtMemberStaffCode.Text = "S4001"
                f.cmdSubmitDiscount.PerformClick()
                shown = f.txtMemberStaffName.Text & "/" & f.txtMemberStaffGroup.Text & "/" & f.lblSalePrice.Text
                f.cmdCancel.PerformClick()
            End Sub)
        Assert.True(fe.OrderModule.DiscountDialog(DiscountType.Staff, 1, trans, resultText), resultText)
        Assert.Contains("ไม่พบพนักงาน", message)
        ' Staff 4001's name and role are shown. Its 10 % coffee promotion takes 5 off, giving
        ' 80.50.
        Assert.Equal("Sam  Cook/Waiter/80.50", shown)
        Assert.Equal(4001, trans.TransactionDiscountDetail.StaffDiscountID)
        Assert.Equal(80.5D, trans.TransactionSummary.fGrandTotalPrice)
        ' Staff discount rows have TypeID 3. There must be exactly one row, for the coffee.
        Assert.Equal(5D, CDec(Assert.Single(DiscountRows(fe, 3).Rows.Cast(Of DataRow)())("DiscountPrice")))
        Assert.Equal(4001, CInt(fe.Rows("SELECT StaffDiscountID FROM OrderTransactionFront WHERE TransactionID = " & trans.TransactionID).Rows(0)(0)))
    End Sub

    ''' <summary>
    ''' Coupon type 4001 (header CP4, numbers 1-100, number 2 already used) with 20 % off coffee, and
    ''' voucher type 4002 (header VC4, numbers 1-100) worth 15 baht on both products.
    ''' </summary>
    Private Sub AddCouponAndVoucherPromotions()
        ' VoucherDetail types link to price groups through PromotionLink (4003 to 4001, 4004 to
        ' 4002). The coupon takes 20 % off coffee only, and the voucher takes 15 baht spread over
        ' both products. Number 2 of coupon type 4001 is marked used ahead of time.
        For Each sql As String In {
            "INSERT INTO VoucherDetail(VoucherTypeID, TypeID, VoucherTypeName, VoucherHeader, ReuseCoupon, Activated, Deleted) VALUES " &
                "(4001, 4, 'Coupon 20%', 'CP4', 0, 1, 0), (4002, 5, 'Voucher 15', 'VC4', 0, 1, 0)",
            "INSERT INTO VoucherRange(VoucherTypeID, StartNo, EndNo) VALUES (4001, 1, 100), (4002, 1, 100)",
            "INSERT INTO Vouchers(VoucherID, VoucherTypeID, ComputerID, Used) VALUES (2, 4001, 1, 1)",
            "INSERT INTO PromotionPriceGroup(PriceGroupID, TypeID, PromotionPriceName, AmountType, PercentDiscount, DiscountAmount, AllowOtherPromo, PriceFromDate, Activated, Deleted) VALUES " &
                "(4003, 4, 'Coupon 20%', 0, 20, 0, 1, '2000-01-01', 1, 0), (4004, 5, 'Voucher 15', 0, 0, 15, 1, '2000-01-01', 1, 0)",
            "INSERT INTO PromotionLink(PriceGroupID, LinkID) VALUES (4003, 4001), (4004, 4002)",
            "INSERT INTO PromotionDiscount(PriceGroupID, ProductID, SaleMode) VALUES (4003, 1, 0), (4004, 1, 0), (4004, 2, 0)"}
            ' All ids are fixed, so like the member helper this runs at most once per test.
            db.DBUtil.sqlExecute(sql, db.Conn)
        Next
    End Sub

    <Fact>
    Public Sub CouponIsAppliedAfterAUsedNumberAndDeleted()
        AddCouponAndVoucherPromotions()
        Dim fe As New FrontEnd(db)
        fe.Add("C001")
        fe.Add("T002")
        Dim resultText As String = ""
        Dim trans As Data_TransactionDetail = fe.Trans
        Dim message As String = ""
        Dim shown As New List(Of String)
        Dialogs.Answer(Of frmCouponVoucherDiscount)(
            Sub(f)
                ' Header CP4 with number 2 matches the Vouchers row inserted as used, so the
                ' insert is refused with a message.
                f.txtCouponVoucherHeaderCode.Text = "CP4"
                f.txtCouponVoucherNumber.Text = "2"
                message = ClickAndReadMessage(f.cmdInsertCouponVoucher)
                f.txtCouponVoucherHeaderCode.Text = "CP4"
                ' Number 1 has not been used, so it is accepted. It becomes the only row in the
                ' coupon table, shown as header/number.
                f.txtCouponVoucherNumber.Text = "1"
                f.cmdInsertCouponVoucher.PerformClick()
                ' Row count and the first row's header/number text, joined with a space into one
                ' string.
                shown.Add(f.xptEditCouponVoucher.TableModel.Rows.Count & " " & f.xptEditCouponVoucher.TableModel.Rows(0).Cells(1).Text)
                ' 20 % of the coffee's 50 is 10, so the sale drops to 75.50.
                shown.Add(f.lblSalePrice.Text)
                f.cmdCancel.PerformClick()
            End Sub)
        Assert.True(fe.OrderModule.DiscountDialog(DiscountType.Coupon, 1, trans, resultText), resultText)
        Assert.Contains("ไม่สามารถใช้ได้แล้ว", message)
        Assert.Equal({"1 CP4/1", "75.50"}, shown.ToArray())
        Assert.Equal(1, trans.TransactionDiscountDetail.CouponDetailList.Count)
        Assert.Equal(75.5D, trans.TransactionSummary.fGrandTotalPrice)
        Dim rows As DataTable = DiscountRows(fe, 4)
        Assert.Equal(1, rows.Rows.Count)
        Assert.Equal(4003, CInt(rows.Rows(0)("PriceGroupID")))
        Assert.Equal(10D, CDec(rows.Rows(0)("DiscountPrice")))
        ' Accepting the coupon writes a used row for number 1 of type 4001.
        Assert.Equal(1, CInt(fe.Rows("SELECT SUM(Used) FROM Vouchers WHERE VoucherTypeID = 4001 AND VoucherID = 1").Rows(0)(0)))

        Dialogs.Answer(Of frmCouponVoucherDiscount)(
            Sub(f)
                ' Clicking column 2 of the coupon row deletes it. The sale goes back to 85.50 with
                ' no rows left.
                Dialogs.ClickCell(f.xptEditCouponVoucher, 0, 2)
                shown.Add(f.xptEditCouponVoucher.TableModel.Rows.Count & " " & f.lblSalePrice.Text)
                f.cmdCancel.PerformClick()
            End Sub)
        Assert.True(fe.OrderModule.DiscountDialog(DiscountType.Coupon, 1, trans, resultText), resultText)
        Assert.Equal("0 85.50", shown(2))
        Assert.Empty(trans.TransactionDiscountDetail.CouponDetailList)
        Assert.Equal(85.5D, trans.TransactionSummary.fGrandTotalPrice)
        Assert.Equal(0, DiscountRows(fe, 4).Rows.Count)
        ' COALESCE is needed because the used row for number 1 has been removed, and SUM over no
        ' rows gives NULL.
        Assert.Equal(0, CInt(fe.Rows("SELECT COALESCE(SUM(Used), 0) FROM Vouchers WHERE VoucherTypeID = 4001 AND VoucherID = 1").Rows(0)(0)))

        ' CP4 (letting other coupons share its lines), then a manual coupon of lower ids on the tea: a refresh
        ' reads them back in the order given, each with its discount.
        For Each sql As String In {
            "INSERT INTO VoucherDetail(VoucherTypeID, TypeID, VoucherTypeName, VoucherHeader, ReuseCoupon, Activated, Deleted) VALUES (4000, 4, 'Pick 20%', 'MN4', 1, 1, 0)",
            "INSERT INTO VoucherRange(VoucherTypeID, StartNo, EndNo) VALUES (4000, 1, 100)",
            "INSERT INTO PromotionPriceGroup(PriceGroupID, TypeID, PromotionPriceName, AmountType, PercentDiscount, AllowOtherPromo, IsManualSelectPromotion, PriceFromDate, Activated, Deleted) VALUES " &
                "(4000, 4, 'Pick 20%', 0, 20, 1, 1, '2000-01-01', 1, 0)",
            "INSERT INTO PromotionLink(PriceGroupID, LinkID) VALUES (4000, 4000)",
            "INSERT INTO PromotionDiscount(PriceGroupID, ProductID, SaleMode) VALUES (4000, 1, 0), (4000, 2, 0)",
            "UPDATE PromotionPriceGroup SET AllowOtherPromoSameLV = 1 WHERE PriceGroupID = 4003"}
            ' These inserts add MN4 (a reusable, manually picked 20 % coupon on both products) and
            ' let CP4 share its lines with other coupons of the same level.
            db.DBUtil.sqlExecute(sql, db.Conn)
        Next
        Dialogs.Answer(Of frmCouponVoucherDiscount)(
            Sub(f)
                f.txtCouponVoucherHeaderCode.Text = "CP4"
                f.txtCouponVoucherNumber.Text = "1"
                f.cmdInsertCouponVoucher.PerformClick()
                ' Accepting MN4 opens the manual pick dialog. Row 1 (the tea) is picked, so only
                ' the tea gets MN4's 20 %.
                f.txtCouponVoucherHeaderCode.Text = "MN4"
                f.txtCouponVoucherNumber.Text = "1"
                ' Registered before the insert click, because the click opens the pick dialog
                ' modally.
                Dialogs.Answer(Of frmManualSelectOrderForPromotion)(
                    Sub(m)
                        Dialogs.ClickCell(m.xptManualSelectOrder, 1, 2)
                        m.xcmdSubmit.PerformClick()
                    End Sub)
                f.cmdInsertCouponVoucher.PerformClick()
                f.cmdCancel.PerformClick()
            End Sub)
        Assert.True(fe.OrderModule.DiscountDialog(DiscountType.Coupon, 1, trans, resultText), resultText)
        ' The refresh rebuilds the discount detail and summary from the saved rows. The asserts
        ' then check the coupon order and amounts as read back.
        Assert.True(fe.OrderModule.RefreshTransactionDiscountDetailAndSummary(True, True, trans))
        Assert.Equal({"CP4", "MN4"}, trans.TransactionDiscountDetail.CouponDetailList.Select(Function(c) c.CouponHeader).ToArray())
        Assert.Equal({"1 4003 10.00", "2 4000 7.00"}, DiscountRows(fe, 4).Rows.Cast(Of DataRow)().Select(Function(r) r(0) & " " & r(1) & " " & CDec(r(2)).ToString("0.00")).ToArray())
        ' 85.50 less 10 and 7 gives 68.50.
        Assert.Equal(68.5D, trans.TransactionSummary.fGrandTotalPrice)
    End Sub

    <Fact>
    Public Sub VoucherIsAppliedAfterAnUnknownHeaderAndDeleted()
        AddCouponAndVoucherPromotions()
        Dim fe As New FrontEnd(db)
        fe.Add("C001")
        fe.Add("T002")
        Dim resultText As String = ""
        Dim trans As Data_TransactionDetail = fe.Trans
        Dim message As String = ""
        Dim shown As String = ""
        Dialogs.Answer(Of frmCouponVoucherDiscount)(
            Sub(f)
                ' No voucher type has header XX4, so the insert is refused with a message. Nothing
                ' is added.
                f.txtCouponVoucherHeaderCode.Text = "XX4"
                f.txtCouponVoucherNumber.Text = "1"
                message = ClickAndReadMessage(f.cmdInsertCouponVoucher)
                f.txtCouponVoucherHeaderCode.Text = "VC4"
                f.txtCouponVoucherNumber.Text = "1"
                f.cmdInsertCouponVoucher.PerformClick()
                ' VC4/1 is accepted. The 15 baht voucher takes the sale from 85.50 to 70.50.
                shown = f.xptEditCouponVoucher.TableModel.Rows(0).Cells(1).Text & " " & f.lblSalePrice.Text
                f.cmdCancel.PerformClick()
            End Sub)
        Assert.True(fe.OrderModule.DiscountDialog(DiscountType.Voucher, 1, trans, resultText), resultText)
        Assert.Contains("ไม่พบ voucher", message)
        Assert.Equal("VC4/1 70.50", shown)
        Assert.Equal(1, trans.TransactionDiscountDetail.VoucherDetailList.Count)
        Assert.Equal(70.5D, trans.TransactionSummary.fGrandTotalPrice)
        ' The 15 baht is spread over the line rows with TypeID 5. Only their sum is checked.
        Assert.Equal(15D, DiscountRows(fe, 5).Rows.Cast(Of DataRow)().Sum(Function(r) CDec(r("DiscountPrice"))))
        ' Using the voucher marks number 1 of type 4002 as used.
        Assert.Equal(1, CInt(fe.Rows("SELECT SUM(Used) FROM Vouchers WHERE VoucherTypeID = 4002 AND VoucherID = 1").Rows(0)(0)))

        Dialogs.Answer(Of frmCouponVoucherDiscount)(
            Sub(f)
                ' Deleting the voucher row clears its line rows and its used mark. The sale goes
                ' back to 85.50.
                Dialogs.ClickCell(f.xptEditCouponVoucher, 0, 2)
                shown = f.xptEditCouponVoucher.TableModel.Rows.Count & " " & f.lblSalePrice.Text
                f.cmdCancel.PerformClick()
            End Sub)
        Assert.True(fe.OrderModule.DiscountDialog(DiscountType.Voucher, 1, trans, resultText), resultText)
        Assert.Equal("0 85.50", shown)
        Assert.Empty(trans.TransactionDiscountDetail.VoucherDetailList)
        Assert.Equal(0, DiscountRows(fe, 5).Rows.Count)
        Assert.Equal(0, CInt(fe.Rows("SELECT COALESCE(SUM(Used), 0) FROM Vouchers WHERE VoucherTypeID = 4002 AND VoucherID = 1").Rows(0)(0)))
    End Sub

    ''' <summary>
    ''' Coffee is below its minimum price (60) and tea may go down to 10. A voucher smaller than what the lines
    ''' allow leaves coffee as it is and takes its share from tea's price; one larger than that gives tea all it
    ''' allows and coffee still nothing.
    ''' </summary>
    <Fact>
    Public Sub VoucherLeavesALineBelowItsMinimumPriceAsItIs()
        AddCouponAndVoucherPromotions()
        Dim fe As New FrontEnd(db)
        fe.Add("C001")
        fe.Add("T002")
        ' The MySQL IF gives the coffee (product 1) a minimum of 60, above its price of 50, and
        ' the tea a minimum of 10. The tea can therefore give up at most 35.50 - 10 = 25.50.
        db.DBUtil.sqlExecute("UPDATE OrderDetailFront SET MinimumPrice = IF(ProductID = 1, 60, 10) WHERE TransactionID = " & fe.Trans.TransactionID, db.Conn)
        ' The price lines are made again from the orders, with their minimums.
        db.DBUtil.sqlExecute("DELETE FROM OrderDetailPriceCalculateTemp WHERE TransactionID = " & fe.Trans.TransactionID, db.Conn)
        ' Rebuilds the price lines deleted just above, so they now carry the new minimums. Without
        ' this the old lines would still show no minimum.
        Assert.True(fe.OrderModule.RefreshTransactionOrderAndDiscountDetail(fe.Trans))
        Dim resultText As String = ""
        Dim trans As Data_TransactionDetail = fe.Trans
        Dim prices As New List(Of String)
        ' The loop runs once with a voucher smaller than the tea allows (15) and once with a
        ' larger one (100). Each pass is undone before the next.
        For Each voucherAmount As Integer In {15, 100}
            ' The voucher price group's amount is changed in the database before the dialog reads
            ' it.
            db.DBUtil.sqlExecute("UPDATE PromotionPriceGroup SET DiscountAmount = " & voucherAmount & " WHERE PriceGroupID = 4004", db.Conn)
            Dialogs.Answer(Of frmCouponVoucherDiscount)(
                Sub(f)
                    f.txtCouponVoucherHeaderCode.Text = "VC4"
                    ' The voucher number equals the amount, so the two passes use numbers 15 and
                    ' 100. Both are inside the 1-100 range, and neither was used before.
                    f.txtCouponVoucherNumber.Text = CStr(voucherAmount)
                    f.cmdInsertCouponVoucher.PerformClick()
                    f.cmdCancel.PerformClick()
                End Sub)
            Assert.True(fe.OrderModule.DiscountDialog(DiscountType.Voucher, 1, trans, resultText), resultText)
            ' Builds one string per pass: each line's price/voucher discount in order, then the
            ' TypeID 5 discount rows, the grand total, and the amount the voucher used.
            prices.Add(String.Join(" ", fe.Rows("SELECT CalculatePrice, VoucherDiscount FROM OrderDetailPriceCalculateTemp WHERE TransactionID = " & trans.TransactionID & " ORDER BY OrderID").Rows.Cast(Of DataRow)().Select(Function(r) CDec(r(0)).ToString("0.00") & "/" & CDec(r(1)).ToString("0.00"))) &
                       " " & String.Join(" ", DiscountRows(fe, 5).Rows.Cast(Of DataRow)().Select(Function(r) CDec(r("DiscountPrice")).ToString("0.00"))) & " " & trans.TransactionSummary.fGrandTotalPrice.ToString("0.00") &
                       " " & CDec(fe.Rows("SELECT SUM(UsedAmount) FROM PayByVoucherFront WHERE TransactionID = " & trans.TransactionID).Rows(0)(0)).ToString("0.00"))
            Dialogs.Answer(Of frmCouponVoucherDiscount)(
                Sub(f)
                    ' Deleting the voucher resets the lines before the next pass.
                    Dialogs.ClickCell(f.xptEditCouponVoucher, 0, 2)
                    f.cmdCancel.PerformClick()
                End Sub)
            Assert.True(fe.OrderModule.DiscountDialog(DiscountType.Voucher, 1, trans, resultText), resultText)
        Next
        ' Per line price/voucher discount, the discount rows, the total and what the voucher used.
        Assert.Equal({"50.00/0.00 20.50/15.00 0.00 15.00 70.50 15.00", "50.00/0.00 10.00/25.50 0.00 25.50 60.00 25.50"}, prices.ToArray())
    End Sub

    <Fact>
    Public Sub CouponOfAManualPromotionDiscountsOnlyTheChosenOrder()
        ' MS4 is a manually picked 20 % coupon on both products. TE4 is a 20 % coupon on tea only
        ' that is not picked by hand.
        For Each sql As String In {
            "INSERT INTO VoucherDetail(VoucherTypeID, TypeID, VoucherTypeName, VoucherHeader, ReuseCoupon, Activated, Deleted) VALUES (4003, 4, 'Pick 20%', 'MS4', 1, 1, 0), (4004, 4, 'Tea 20%', 'TE4', 1, 1, 0)",
            "INSERT INTO VoucherRange(VoucherTypeID, StartNo, EndNo) VALUES (4003, 1, 100), (4004, 1, 100)",
            "INSERT INTO PromotionPriceGroup(PriceGroupID, TypeID, PromotionPriceName, AmountType, PercentDiscount, AllowOtherPromo, IsManualSelectPromotion, PriceFromDate, Activated, Deleted) VALUES " &
                "(4005, 4, 'Pick 20%', 0, 20, 1, 1, '2000-01-01', 1, 0), (4006, 4, 'Tea 20%', 0, 20, 1, 0, '2000-01-01', 1, 0)",
            "INSERT INTO PromotionLink(PriceGroupID, LinkID) VALUES (4005, 4003), (4006, 4004)",
            "INSERT INTO PromotionDiscount(PriceGroupID, ProductID, SaleMode) VALUES (4005, 1, 0), (4005, 2, 0), (4006, 2, 0)"}
            db.DBUtil.sqlExecute(sql, db.Conn)
        Next
        Dim fe As New FrontEnd(db)
        fe.Add("C001")
        fe.Add("T002")
        Dim resultText As String = ""
        Dim trans As Data_TransactionDetail = fe.Trans
        Dim shown As New List(Of String)
        Dialogs.Answer(Of frmCouponVoucherDiscount)(
            Sub(f)
                f.txtCouponVoucherHeaderCode.Text = "MS4"
                f.txtCouponVoucherNumber.Text = "1"
                ' Cancelling the pick dialog adds no coupon, so the table stays empty ("0").
                Dialogs.Answer(Of frmManualSelectOrderForPromotion)(Sub(m) m.cmdCancel.PerformClick())
                f.cmdInsertCouponVoucher.PerformClick()
                shown.Add(f.xptEditCouponVoucher.TableModel.Rows.Count.ToString())
                f.txtCouponVoucherHeaderCode.Text = "MS4"
                f.txtCouponVoucherNumber.Text = "1"
                Dialogs.Answer(Of frmManualSelectOrderForPromotion)(
                    Sub(m)
                        ' The pick dialog lists one row per order, with the product name in column
                        ' 2 (Coffee, then Tea).
                        For Each r As XPTable.Models.Row In m.xptManualSelectOrder.TableModel.Rows
                            shown.Add(r.Cells(2).Text)
                        Next
                        ' Picking row 1 (the tea) applies MS4 only there. 20 % of 35.50 rounds to
                        ' 7, so 85.50 - 7 = 78.50.
                        Dialogs.ClickCell(m.xptManualSelectOrder, 1, 2)
                        m.xcmdSubmit.PerformClick()
                    End Sub)
                f.cmdInsertCouponVoucher.PerformClick()
                shown.Add(f.xptEditCouponVoucher.TableModel.Rows.Count & " " & f.lblSalePrice.Text)
                ' MS4's order picked again: the coffee in place of the tea.
                Dialogs.Answer(Of frmManualSelectOrderForPromotion)(
                    Sub(m)
                        ' Clicking the coffee row adds it and clicking the tea row removes it, so
                        ' after submit only the coffee is picked.
                        Dialogs.ClickCell(m.xptManualSelectOrder, 0, 2)
                        Dialogs.ClickCell(m.xptManualSelectOrder, 1, 2)
                        m.xcmdSubmit.PerformClick()
                    End Sub)
                ' Column 3 of the coupon row opens the pick dialog answered above. After it, MS4
                ' takes 10 off the coffee, giving 75.50.
                Dialogs.ClickCell(f.xptEditCouponVoucher, 0, 3)
                shown.Add(f.lblSalePrice.Text)
                ' A coupon that is not picked by hand works on every order: TE4 on the tea.
                f.txtCouponVoucherHeaderCode.Text = "TE4"
                f.txtCouponVoucherNumber.Text = "1"
                ' TE4 needs no pick. It takes 7 off the tea while MS4 keeps the coffee, giving
                ' 75.50 - 7 = 68.50.
                f.cmdInsertCouponVoucher.PerformClick()
                shown.Add(f.lblSalePrice.Text)
                f.cmdCancel.PerformClick()
            End Sub)
        Assert.True(fe.OrderModule.DiscountDialog(DiscountType.Coupon, 1, trans, resultText), resultText)
        ' 20 % of the tea's 35.50 is rounded to whole baht; 20 % of the coffee's 50 is 10.
        Assert.Equal({"0", "Coffee", "Tea", "1 78.50", "75.50", "68.50"}, shown.ToArray())
        Dim rows As DataTable = DiscountRows(fe, 4)
        Assert.Equal({"1:4005:10", "2:4006:7"}, rows.Rows.Cast(Of DataRow)().Select(Function(r) r("OrderDetailID") & ":" & r("PriceGroupID") & ":" & CDec(r("DiscountPrice")).ToString("0.##")).ToArray())
        Assert.Equal(1, CInt(Assert.Single(fe.Rows("SELECT OrderDetailID FROM OrderSelectPromotionTemp WHERE PriceGroupID = 4005 AND TransactionID = " & trans.TransactionID).Rows.Cast(Of DataRow)())(0)))
        ' The refresh rebuilds the discounts from the saved choice and gives the same 68.50, so
        ' the pick survives a reload.
        Assert.True(fe.OrderModule.RefreshTransactionOrderAndDiscountDetail(trans))
        Assert.Equal(68.5D, trans.TransactionSummary.fGrandTotalPrice)
    End Sub

    ''' <summary>Fast discount buttons 4001-4003: 10 %, member M4002 (expired card) and member M4001.</summary>
    Private Sub AddFastDiscountButtons()
        ' The member promotions come first because two buttons apply members M4002 and M4001.
        ' Price group 4001 is also linked to shop 1.
        AddMemberAndStaffPromotions()
        ' Button 4001 is type 1 with a 10 % value. Buttons 4002 and 4003 are type 3 and carry a
        ' member code with no value. ButtonOrder repeats the id.
        For Each sql As String In {
            "INSERT INTO PromotionShopLink(PriceGroupID, ShopID) VALUES (4001, 1)",
            "INSERT INTO DiscountButton(ID, Type, Discount, MemberStaffCode, ButtonOrder, ButtonName, Deleted) VALUES " &
                "(4001, 1, 10, '', 4001, 'Less 10%', 0), (4002, 3, 0, 'M4002', 4002, 'Bob', 0), (4003, 3, 0, 'M4001', 4003, 'Ann', 0)"}
            db.DBUtil.sqlExecute(sql, db.Conn)
        Next
    End Sub

    ''' <summary>The shown fast discount button with this caption.</summary>
    Private Shared Function FastButton(ByVal f As frmFastDiscount, ByVal caption As String) As MyXPButton.MyXPButton
        ' First throws when no visible button has the caption, so a missing button fails the test
        ' at this call.
        Return f.pnlFastDiscountButton.Controls.OfType(Of MyXPButton.MyXPButton)().First(Function(b) b.Visible AndAlso b.Text = caption)
    End Function

    <Fact>
    Public Sub FastDiscountAppliesAPercentAndAMemberAfterAnExpiredCardAndClearsThem()
        AddFastDiscountButtons()
        Dim fe As New FrontEnd(db)
        fe.Add("C001")
        fe.Add("T002")
        Dim resultText As String = ""
        Dim trans As Data_TransactionDetail = fe.Trans
        Dim message As String = ""
        Dim shown As New List(Of String)
        Dialogs.Answer(Of frmFastDiscount)(
            Sub(f)
                ' Read before any button is pressed: 85.50.
                shown.Add(f.lblSalePrice.Text)
                ' Bob's card has expired, so his button shows a message and applies nothing.
                message = ClickAndReadMessage(FastButton(f, "Bob"))
                FastButton(f, "Less 10%").PerformClick()
                ' The 10 % button, then Ann's member button. The member discount is applied first
                ' and the 10 % comes after it, whatever order they are pressed in.
                FastButton(f, "Ann").PerformClick()
                shown.Add(f.lblSalePrice.Text)
                f.cmdCancel.PerformClick()
            End Sub)
        Assert.True(fe.OrderModule.FastDiscountDialog(1, trans, resultText), resultText)
        Assert.Contains("หมดอายุ", message)
        ' Member 10 % on coffee (5), then the other 10 % on what is left: 4.50 and 3.55, each rounded to whole baht (5 and 4).
        Assert.Equal({"85.50", "71.50"}, shown.ToArray())
        Assert.Equal(4001, trans.TransactionDiscountDetail.MemberDiscountID)
        Assert.Equal(10D, trans.TransactionDiscountDetail.OtherPercentDiscount)
        Assert.Equal(71.5D, trans.TransactionSummary.fGrandTotalPrice)
        ' One member row (5 off coffee) and two TypeID 6 rows, one per line for the other 10 %.
        Assert.Equal(5D, CDec(Assert.Single(DiscountRows(fe, 1).Rows.Cast(Of DataRow)())("DiscountPrice")))
        Assert.Equal(2, DiscountRows(fe, 6).Rows.Count)
        Dim header As DataRow = fe.Rows("SELECT MemberDiscountID, OtherPercentDiscount FROM OrderTransactionFront WHERE TransactionID = " & trans.TransactionID).Rows(0)
        Assert.Equal(4001, CInt(header("MemberDiscountID")))
        Assert.Equal(10D, CDec(header("OtherPercentDiscount")))

        Dialogs.Answer(Of frmFastDiscount)(
            Sub(f)
                ' ButtonColorB is compared as ARGB integers. This shows which member button is
                ' marked as applied when the dialog opens again.
                shown.Add(FastButton(f, "Ann").ButtonColorB.ToArgb().ToString() & " " & FastButton(f, "Bob").ButtonColorB.ToArgb().ToString())
                ' One button clears both the member discount and the percent. The sale goes back
                ' to 85.50 and no promotion rows are left.
                f.cmdClearAllDiscount.PerformClick()
                shown.Add(f.lblSalePrice.Text)
                f.cmdCancel.PerformClick()
            End Sub)
        Assert.True(fe.OrderModule.FastDiscountDialog(1, trans, resultText), resultText)
        ' The applied member's button is shown selected (green), the other one normal (yellow).
        Assert.Equal(Color.FromArgb(143, 218, 141).ToArgb() & " " & Color.FromArgb(255, 255, 192).ToArgb(), shown(2))
        Assert.Equal("85.50", shown(3))
        Assert.Equal(0, trans.TransactionDiscountDetail.MemberDiscountID)
        Assert.Equal(0D, trans.TransactionDiscountDetail.OtherPercentDiscount)
        Assert.Equal(0, fe.Rows("SELECT * FROM OrderPromotionDiscountDetailFront WHERE TransactionID = " & trans.TransactionID).Rows.Count)
    End Sub

    <Fact>
    Public Sub ManageDiscountOpensTheMemberAndCouponDialogsAndListsThePromotions()
        AddMemberAndStaffPromotions()
        AddCouponAndVoucherPromotions()
        ' Links the member and voucher price groups to shop 1. This is needed for them to appear
        ' in the promotion list checked at the end.
        db.DBUtil.sqlExecute("INSERT INTO PromotionShopLink(PriceGroupID, ShopID) VALUES (4001, 1), (4004, 1)", db.Conn)
        Dim fe As New FrontEnd(db)
        fe.Add("C001")
        fe.Add("T002")
        Dim resultText As String = ""
        Dim trans As Data_TransactionDetail = fe.Trans
        Dim message As String = ""
        Dim shown As New List(Of String)
        Dialogs.Answer(Of frmManageDiscount)(
            Sub(f)
                shown.Add(f.lblSalePrice.Text)
                ' The nested handlers are registered before their buttons are clicked. Each
                ' manager button opens its own dialog modally.
                Dialogs.Answer(Of frmMemberStaffDiscount)(
                    Sub(m)
                        m.txtMemberStaffCode.Text = "M4001"
                        m.cmdSubmitDiscount.PerformClick()
                        m.cmdCancel.PerformClick()
                    End Sub)
                ' The member dialog opened here applies M4001, 5 off coffee.
                f.cmdMemberDiscount.PerformClick()
                Dialogs.Answer(Of frmCouponVoucherDiscount)(
                    Sub(c)
                        c.txtCouponVoucherHeaderCode.Text = "XX4"
                        c.txtCouponVoucherNumber.Text = "1"
                        ' XX4 is not a known header, so a message is shown. VC4/1 is then accepted
                        ' for 15 off.
                        message = ClickAndReadMessage(c.cmdInsertCouponVoucher)
                        c.txtCouponVoucherHeaderCode.Text = "VC4"
                        c.txtCouponVoucherNumber.Text = "1"
                        c.cmdInsertCouponVoucher.PerformClick()
                        c.cmdCancel.PerformClick()
                    End Sub)
                f.cmdCouponVoucherDiscount.PerformClick()
                ' 85.50 less the member's 5 and the voucher's 15 gives 65.50.
                shown.Add(f.lblSalePrice.Text)
                ' Coffee's row: its member discount column.
                shown.Add(f.lvwDisplayOrderDetail.Items(0).SubItems(5).Text)
                Dialogs.Answer(Of frmListPromotion)(
                    Sub(l)
                        ' Only the two promotions set up here are collected. Any other promotion
                        ' in the list is ignored.
                        For Each item As ListViewItem In l.lvwPromotionDetail.Items
                            If item.SubItems(1).Text.StartsWith("Member 10%") OrElse item.SubItems(1).Text.StartsWith("Voucher 15") Then shown.Add(item.SubItems(1).Text)
                        Next
                        l.cmdCancel.PerformClick()
                    End Sub)
                ' Opens the promotion list answered above. It has to come after the discounts are
                ' applied for both to be listed.
                f.xcmdListPromotion.PerformClick()
                f.cmdCancel.PerformClick()
            End Sub)
        ' ManageTransactionDiscount opens the manager form that runs the handler above, all on one
        ' transaction.
        Assert.True(fe.OrderModule.ManageTransactionDiscount(1, trans, resultText), resultText)
        Assert.Contains("ไม่พบรหัสโปรโมชั่น", message)
        Assert.Equal({"85.50", "65.50", "5.00", "Member 10%", "Voucher 15"}, shown.ToArray())
        Assert.Equal(4001, trans.TransactionDiscountDetail.MemberDiscountID)
        Assert.Equal(1, trans.TransactionDiscountDetail.VoucherDetailList.Count)
        Assert.Equal(65.5D, trans.TransactionSummary.fGrandTotalPrice)
        Assert.Equal(5D, CDec(Assert.Single(DiscountRows(fe, 1).Rows.Cast(Of DataRow)())("DiscountPrice")))
        Assert.Equal(15D, DiscountRows(fe, 5).Rows.Cast(Of DataRow)().Sum(Function(r) CDec(r("DiscountPrice"))))
    End Sub

    <Fact>
    Public Sub ManageDiscountUsesAndCancelsACouponOfTheMembersPromotionPackage()
        ' The package gives group 4001 one coupon of type 4001 (20 % on coffee). M4001 is put in
        ' group 4001, born on 29 February.
        AddMemberAndStaffPromotions()
        AddCouponAndVoucherPromotions()
        For Each sql As String In {
            "INSERT INTO MemberPromotionPackageSetting(PromotionPackageID, PromotionPackageName, ForMemberBirthday, Activated, Deleted) VALUES (4001, 'Welcome', 0, 1, 0)",
            "INSERT INTO MemberPromotionPackageMemberGroupSetting(PromotionPackageID, MemberGroupID) VALUES (4001, 4001)",
            "INSERT INTO MemberPromotionPackageComponentSetting(PromotionPackageID, VoucherTypeID, NoOfVoucher) VALUES (4001, 4001, 1)",
            "UPDATE Members SET MemberBirthDay = '1996-02-29' WHERE MemberID = 4001"}
            db.DBUtil.sqlExecute(sql, db.Conn)
        Next
        ' Set on the global before the sale is built. Dispose sets it back to 0.
        FrontUtil.clsUtilData.POSMemberPromotionPackageFeature = 1
        Dim fe As New FrontEnd(db)
        ' A member born on 29 February, in a year with no such day.
        FrontUtil.clsUtilData.POSCurrentDate = New Date(2027, 1, 15)
        fe.Add("C001")
        fe.Add("T002")
        Dim resultText As String = ""
        Dim trans As Data_TransactionDetail = fe.Trans
        Dim shown As New List(Of String)
        ' Without a member on the bill the manager offers no package.
        Dialogs.Answer(Of frmManageDiscount)(
            Sub(f)
                ' Before a member is applied the package button is hidden ("False").
                shown.Add(f.cmdPromotionPackageDiscount.Visible.ToString())
                Dialogs.Answer(Of frmMemberStaffDiscount)(
                    Sub(m)
                        m.txtMemberStaffCode.Text = "M4001"
                        m.cmdSubmitDiscount.PerformClick()
                        m.cmdCancel.PerformClick()
                    End Sub)
                f.cmdMemberDiscount.PerformClick()
                f.cmdCancel.PerformClick()
            End Sub)
        Assert.True(fe.OrderModule.ManageTransactionDiscount(1, trans, resultText), resultText)
        Dialogs.Answer(Of frmManageDiscount)(
            Sub(f)
                ' Once M4001 is on the bill, the package button is shown ("True").
                shown.Add(f.cmdPromotionPackageDiscount.Visible.ToString())
                Dialogs.Answer(Of frmMemberPromotionPackageDiscount)(
                    Sub(p)
                        ' Package name, member code, and the first detail row's coupon type name.
                        shown.Add(p.cboPromotionPackage.Text & "/" & p.txtMemberCode.Text & "/" & p.xptDisplayPackageDetail.TableModel.Rows(0).Cells(1).Text)
                        ' The first use is tried while the detail table is renamed away. The error
                        ' message is answered, and the sale keeps no coupon: "0 80.50".
                        ClickPackageDetailWithItsTableAway(p)
                        shown.Add(trans.TransactionDiscountDetail.CouponDetailList.Count & " " & trans.TransactionSummary.fGrandTotalPrice.ToString("0.00"))
                        ' The same click with the table back succeeds. The coupon takes 20 % of
                        ' the 45 left on coffee, which is 9, and the total goes from 80.50 to
                        ' 71.50.
                        Dialogs.ClickCell(p.xptDisplayPackageDetail, 0, 4)
                        ' The detail row's column 3 text after the use is only compared, as "Main
                        ' Shop".
                        shown.Add(p.xptDisplayPackageDetail.TableModel.Rows(0).Cells(3).Text)
                        p.cmdCancel.PerformClick()
                    End Sub)
                f.cmdPromotionPackageDiscount.PerformClick()
                shown.Add(f.lblSalePrice.Text)
                f.cmdCancel.PerformClick()
            End Sub)
        Assert.True(fe.OrderModule.ManageTransactionDiscount(1, trans, resultText), resultText)
        ' Member 5 off coffee, then the package's coupon 20 % of the 45 left; a use that could not be saved
        ' leaves the sale without the coupon.
        Assert.Equal({"False", "True", "Welcome/M4001/Coupon 20%", "0 80.50", "Main Shop", "71.50"}, shown.ToArray())
        Assert.Equal(1, trans.TransactionDiscountDetail.CouponDetailList.Count)
        Assert.Equal(9D, CDec(Assert.Single(DiscountRows(fe, 4).Rows.Cast(Of DataRow)())("DiscountPrice")))
        Dim detail As DataRow = Assert.Single(fe.Rows("SELECT d.* FROM MemberPromotionPackageDetail d, MemberPromotionPackage p WHERE p.PackageID = d.PackageID AND p.MemberID = 4001").Rows.Cast(Of DataRow)())
        ' A used package detail has status 1 and records the sale's transaction id.
        Assert.Equal(1, CInt(detail("PackageStatus")))
        Assert.Equal(trans.TransactionID, CInt(detail("TransactionID")))

        Dialogs.Answer(Of frmManageDiscount)(
            Sub(f)
                Dialogs.Answer(Of frmMemberPromotionPackageDiscount)(
                    Sub(p)
                        ' A cancel that could not be saved leaves the coupon on the sale.
                        ClickPackageDetailWithItsTableAway(p)
                        shown.Add(trans.TransactionDiscountDetail.CouponDetailList.Count & " " & trans.TransactionSummary.fGrandTotalPrice.ToString("0.00"))
                        ' The cancel then succeeds. The coupon goes, the total returns to 80.50,
                        ' and the detail status returns to 0.
                        Dialogs.ClickCell(p.xptDisplayPackageDetail, 0, 4)
                        p.cmdCancel.PerformClick()
                    End Sub)
                f.cmdPromotionPackageDiscount.PerformClick()
                shown.Add(f.lblSalePrice.Text)
                f.cmdCancel.PerformClick()
            End Sub)
        Assert.True(fe.OrderModule.ManageTransactionDiscount(1, trans, resultText), resultText)
        ' Entries 0 to 5 come from the first manager session, so only this session's two are
        ' compared.
        Assert.Equal({"1 71.50", "80.50"}, shown.Skip(6).ToArray())
        Assert.Empty(trans.TransactionDiscountDetail.CouponDetailList)
        Assert.Equal(0, DiscountRows(fe, 4).Rows.Count)
        Assert.Equal(0, CInt(fe.Rows("SELECT d.PackageStatus FROM MemberPromotionPackageDetail d, MemberPromotionPackage p WHERE p.PackageID = d.PackageID AND p.MemberID = 4001").Rows(0)(0)))
    End Sub

    ''' <summary>A birthday package whose days run across the new year is offered early in January, for last year's birthday.</summary>
    <Fact>
    Public Sub MemberDialogOffersTheBirthdayPackageAcrossTheNewYear()
        AddMemberAndStaffPromotions()
        AddCouponAndVoucherPromotions()
        ' A birthday package valid from 5 days before to 5 days after the birthday, for group
        ' 4001, and M4001's birthday is set to 30 December.
        For Each sql As String In {
            "INSERT INTO MemberPromotionPackageSetting(PromotionPackageID, PromotionPackageName, ForMemberBirthday, DayBeforeBirthDay, DayAfterBirthDay, Activated, Deleted) VALUES (4002, 'Birthday', 1, 5, 5, 1, 0)",
            "INSERT INTO MemberPromotionPackageMemberGroupSetting(PromotionPackageID, MemberGroupID) VALUES (4002, 4001)",
            "INSERT INTO MemberPromotionPackageComponentSetting(PromotionPackageID, VoucherTypeID, NoOfVoucher) VALUES (4002, 4001, 1)",
            "UPDATE Members SET MemberBirthDay = '1990-12-30' WHERE MemberID = 4001"}
            db.DBUtil.sqlExecute(sql, db.Conn)
        Next
        FrontUtil.clsUtilData.POSMemberPromotionPackageFeature = 1
        Dim fe As New FrontEnd(db)
        ' 2 January 2027 is 3 days after 30 December 2026, inside the 5 days after. The package
        ' offered is therefore the one for 2026.
        FrontUtil.clsUtilData.POSCurrentDate = New Date(2027, 1, 2)
        fe.Add("C001")
        Dim resultText As String = ""
        Dim shown As String = ""
        Dialogs.Answer(Of frmMemberStaffDiscount)(
            Sub(m)
                m.txtMemberStaffCode.Text = "M4001"
                m.cmdSubmitDiscount.PerformClick()
                ' Registered before the use-package button is clicked, because that click opens
                ' the package dialog modally.
                Dialogs.Answer(Of frmMemberPromotionPackageDiscount)(
                    Sub(p)
                        shown = p.cboPromotionPackage.Text & " " & p.xptDisplayPackageDetail.TableModel.Rows.Count
                        p.cmdCancel.PerformClick()
                    End Sub)
                m.xcmdUsePromotionPackage.PerformClick()
                m.cmdCancel.PerformClick()
            End Sub)
        Assert.True(fe.OrderModule.DiscountDialog(DiscountType.Member, 1, fe.Trans, resultText), resultText)
        ' The package name carries the birthday's year. The table has one detail row, from
        ' NoOfVoucher 1.
        Assert.Equal("Birthday (2026) 1", shown)
    End Sub

    ''' <summary>Clicks the package detail's use or cancel button while its table is away, answering the error shown.</summary>
    Private Sub ClickPackageDetailWithItsTableAway(ByVal p As frmMemberPromotionPackageDiscount)
        ' While the table is renamed, the dialog's save fails and it shows an error message, which
        ' the handler below answers with OK.
        db.DBUtil.sqlExecute("RENAME TABLE MemberPromotionPackageDetail TO MemberPromotionPackageDetailAway", db.Conn)
        ' The Finally puts the table back even if the click throws. This keeps the later steps and
        ' later tests working on the real table.
        Try
            Dialogs.Answer(Of FormMessageDialog)(Sub(m) m.cmdOK.PerformClick())
            Dialogs.ClickCell(p.xptDisplayPackageDetail, 0, 4)
        Finally
            db.DBUtil.sqlExecute("RENAME TABLE MemberPromotionPackageDetailAway TO MemberPromotionPackageDetail", db.Conn)
        End Try
    End Sub

#Region "Rules the discount dialogs rest on"
    <Fact>
    Public Sub OtherDiscountIsNotOpenedForAStaffWithoutThePermission()
        AddMemberAndStaffPromotions()
        Dim fe As New FrontEnd(db)
        fe.Add("C001")
        fe.Add("T002")
        ' Staff 4001 has role 4001, which has no permission rows in this test, and it becomes the
        ' logged-in staff.
        FrontUtil.clsUtilData.POSStaffData = FrontUtil.clsUtilData.RetrieveStaffDetail(fe.Session.DBUtil, fe.Session.Conn, 4001)
        Dim opened As Boolean = False
        Dim message As String = ""
        ' This handler is registered only to record whether the form opens. The asserts expect it
        ' never runs.
        Dialogs.Answer(Of frmOtherDiscount)(Sub(f)
                                               opened = True
                                               f.cmdCancel.PerformClick()
                                           End Sub)
        Dialogs.Answer(Of FormMessageDialog)(Sub(m)
                                                 message = m.lblMessage.Text
                                                 m.cmdOK.PerformClick()
                                             End Sub)
        ' A sentinel value. It shows that a refused opening leaves resultText untouched while
        ' still returning true.
        Dim resultText As String = "unchanged"
        Dim trans As Data_TransactionDetail = fe.Trans
        Assert.True(fe.OrderModule.DiscountDialog(DiscountType.Other, 4001, trans, resultText))
        Assert.Equal("unchanged", resultText)
        Assert.False(opened)
        Assert.Contains("ส่วนลดอื่น", message)
        ' The caller's transaction object is handed back as it was.
        Assert.Same(fe.Trans, trans)
    End Sub

    <Fact>
    Public Sub OtherDiscountAfterTheBillPrintNeedsAnAuthorizerWhenTheShopLocksIt()
        AddMemberAndStaffPromotions()
        ' Gives role 4001 the permission it needs to authorize discounts, so S4001 can approve
        ' below.
        db.DBUtil.sqlExecute("INSERT INTO StaffPermission(StaffRoleID, PermissionName) VALUES (4001, 'AuthorizeDiscountPromotion')", db.Conn)
        Dim fe As New FrontEnd(db)
        fe.Add("C001")
        fe.Add("T002")
        ' With this shop property set and the bill detail marked as printed, discount edits need
        ' an authorizer. The Finally below resets the property.
        FrontUtil.clsUtilData.POSShopProperty("LockEditOrderAfterPrintBillDetail") = 1
        Dim trans As Data_TransactionDetail = fe.Trans
        trans.NoPrintBillDetail = 1
        Dim shown As New List(Of String)
        ' Answers the authorize dialog. It can first try a wrong password, record the error label,
        ' and then sign in as S4001 with a reason.
        Dim authorize As Action(Of Boolean) =
            Sub(wrongPasswordFirst As Boolean)
                Dialogs.Answer(Of FormAuthorize)(
                    Sub(a)
                        a.txtStaffCode.Text = "S4001"
                        If wrongPasswordFirst Then
                            a.txtPassword.Text = "0000"
                            a.cmdOK.PerformClick()
                            shown.Add(a.lblError.Text)
                        End If
                        a.txtPassword.Text = "4001"
                        a.txtReason.Text = "regular guest"
                        a.cmdOK.PerformClick()
                    End Sub)
            End Sub
        Dialogs.Answer(Of frmOtherDiscount)(
            Sub(f)
                ' Cancelling the first authorize leaves the percent box disabled ("False").
                Dialogs.Answer(Of FormAuthorize)(Sub(a) a.cmdCancel.PerformClick())
                f.cmdOtherPercentDiscount.PerformClick()
                shown.Add(f.txtOtherPercentDiscount.Enabled.ToString())
                ' Registered before the click that needs it. The wrong password shows the error
                ' text, and the right one enables the box ("True").
                authorize(True)
                f.cmdOtherPercentDiscount.PerformClick()
                shown.Add(f.txtOtherPercentDiscount.Enabled.ToString())
                f.txtOtherPercentDiscount.Text = "10"
                ' Adding the discount asks for authorization again. 10 % then gives 85.50 - 5 - 4
                ' = 76.50.
                authorize(False)
                f.cmdAddOtherDiscount.PerformClick()
                shown.Add(f.lblSalePrice.Text)
                f.cmdCancel.PerformClick()
            End Sub)
        Dim resultText As String = ""
        ' The Finally clears the shop lock even when DiscountDialog fails, so later tests are not
        ' asked to authorize.
        Try
            Assert.True(fe.OrderModule.DiscountDialog(DiscountType.Other, 1, trans, resultText), resultText)
        Finally
            FrontUtil.clsUtilData.POSShopProperty("LockEditOrderAfterPrintBillDetail") = 0
        End Try
        Assert.Equal({"False", "The staff code or password is not correct.", "True", "76.50"}, shown.ToArray())
        Assert.Equal(10D, trans.TransactionDiscountDetail.OtherPercentDiscount)
    End Sub

    <Fact>
    Public Sub OtherAmountAboveWhatTheLinesAllowIsCutDown()
        Dim fe As New FrontEnd(db)
        fe.Add("C001")
        fe.Add("T002")
        Dim shown As New List(Of String)
        Dialogs.Answer(Of frmOtherDiscount)(
            Sub(f)
                f.cmdOtherAmountDiscount.PerformClick()
                ' 100 is more than the sale's 85.50. The amount is cut down to 85.50, the box
                ' shows it, and the total becomes 0.00.
                f.txtOtherAmountDiscount.Text = "100"
                f.cmdAddOtherDiscount.PerformClick()
                shown.Add(f.txtOtherAmountDiscount.Text)
                shown.Add(f.lblSalePrice.Text)
                f.cmdCancel.PerformClick()
            End Sub)
        Dim resultText As String = ""
        Dim trans As Data_TransactionDetail = fe.Trans
        Assert.True(fe.OrderModule.DiscountDialog(DiscountType.Other, 1, trans, resultText), resultText)
        Assert.Equal({"85.50", "0.00"}, shown.ToArray())
        Assert.Equal(85.5D, trans.TransactionDiscountDetail.OtherAmountDiscount)
        ' The line rows together hold the whole 85.50 that was cut down.
        Assert.Equal(85.5D, OtherDiscountRows(fe).Rows.Cast(Of DataRow)().Sum(Function(r) CDec(r("DiscountPrice"))))
    End Sub

    <Fact>
    Public Sub MemberAndCouponBelowTheirMinimumSpendAreRefused()
        ' Price groups 4006 (member group 4002) and 4007 (coupon OP4) both need a spend over 100
        ' (OverPrice), and the sale is only 85.50.
        For Each sql As String In {
            "INSERT INTO MemberGroup(MemberGroupID, MemberGroupName) VALUES (4002, 'Silver')",
            "INSERT INTO Members(MemberID, MemberCode, MemberFirstName, MemberLastName, MemberGroupID, Activated, Deleted) VALUES (4003, 'M4003', 'Cy', 'Low', 4002, 1, 0)",
            "INSERT INTO VoucherDetail(VoucherTypeID, TypeID, VoucherTypeName, VoucherHeader, ReuseCoupon, Activated, Deleted) VALUES (4004, 4, 'Big spender', 'OP4', 1, 1, 0)",
            "INSERT INTO VoucherRange(VoucherTypeID, StartNo, EndNo) VALUES (4004, 1, 100)",
            "INSERT INTO PromotionPriceGroup(PriceGroupID, TypeID, PromotionPriceName, AmountType, PercentDiscount, OverPrice, AllowOtherPromo, PriceFromDate, Activated, Deleted) VALUES " &
                "(4006, 1, 'Silver 10%', 0, 10, 100, 1, '2000-01-01', 1, 0), (4007, 4, 'Big spender 10%', 0, 10, 100, 1, '2000-01-01', 1, 0)",
            "INSERT INTO PromotionLink(PriceGroupID, LinkID) VALUES (4006, 4002), (4007, 4004)",
            "INSERT INTO PromotionDiscount(PriceGroupID, ProductID, SaleMode) VALUES (4006, 1, 0), (4006, 2, 0), (4007, 1, 0), (4007, 2, 0)"}
            db.DBUtil.sqlExecute(sql, db.Conn)
        Next
        Dim fe As New FrontEnd(db)
        fe.Add("C001")
        fe.Add("T002")
        Dim trans As Data_TransactionDetail = fe.Trans
        Dim resultText As String = ""
        Dim messages As New List(Of String)
        Dialogs.Answer(Of frmMemberStaffDiscount)(
            Sub(f)
                f.txtMemberStaffCode.Text = "M4003"
                ' The member is refused with a message that mentions 100.00, and no member
                ' discount is applied.
                messages.Add(ClickAndReadMessage(f.cmdSubmitDiscount))
                f.cmdCancel.PerformClick()
            End Sub)
        Assert.True(fe.OrderModule.DiscountDialog(DiscountType.Member, 1, trans, resultText), resultText)
        Dialogs.Answer(Of frmCouponVoucherDiscount)(
            Sub(f)
                f.txtCouponVoucherHeaderCode.Text = "OP4"
                f.txtCouponVoucherNumber.Text = "1"
                ' The coupon is refused the same way, and the coupon table stays empty ("0").
                messages.Add(ClickAndReadMessage(f.cmdInsertCouponVoucher))
                messages.Add(f.xptEditCouponVoucher.TableModel.Rows.Count.ToString())
                f.cmdCancel.PerformClick()
            End Sub)
        Assert.True(fe.OrderModule.DiscountDialog(DiscountType.Coupon, 1, trans, resultText), resultText)
        Assert.Contains("100.00", messages(0))
        Assert.Contains("100.00", messages(1))
        Assert.Equal("0", messages(2))
        Assert.Equal(0, trans.TransactionDiscountDetail.MemberDiscountID)
        Assert.Empty(trans.TransactionDiscountDetail.CouponDetailList)
        Assert.Equal(85.5D, trans.TransactionSummary.fGrandTotalPrice)
        ' Neither refusal left any promotion discount row on the transaction.
        Assert.Equal(0, fe.Rows("SELECT * FROM OrderPromotionDiscountDetailFront WHERE TransactionID = " & trans.TransactionID).Rows.Count)
    End Sub
#End Region
End Class
