Imports POSTypeClass

''' <summary>
''' J11, J21-J23, J31, J34 and J35: member discounts and promotion packages, bonus products, member
''' promotions, price-calculation rows, web-service discounts, N-promotion conversion and senior-citizen
''' details. Each test inserts its own rows (ids 5000-5999) and removes them again.
''' </summary>
<Collection("Database")>
Public Class PromotionJobsTests
    ''' <summary>
    ''' Shared fixture of the xUnit collection "Database"; every helper below runs its SQL on
    ''' db.Conn with no transaction, so each statement takes effect at once.
    ''' </summary>
    Private ReadOnly db As TestDatabase

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this constructor runs before every test;
    ''' INSERT IGNORE skips the products and prices already there from an earlier run, so repeating
    ''' it does not fail.
    ''' </summary>
    Public Sub New(ByVal database As TestDatabase)
        db = database
        ' Two products of these tests only (P5001 100, P5002 40), so that their promotions touch no other test; a
        ' discount may take their whole price (LimitDiscountPercent 100: minimum price 0).
        Exec("INSERT IGNORE INTO Products(ProductID, ProductCode, ProductBarCode, ProductName, ProductDeptID, ProductTypeID, ProductSet, VATType, HasServiceCharge, PrinterID, DiscountAllow, LimitDiscountPercent, SaleMode1) VALUES " &
             "(5001, 'P5001', '885005001', 'Steak', 1, 1, 0, 1, 1, '1', 1, 100, 1), (5002, 'P5002', '885005002', 'Salad', 1, 1, 0, 1, 1, '1', 1, 100, 1)")
        ' MainPrice 1 over a range wide enough for any run date makes 100 and 40 the sale-mode-1
        ' prices, the base of all sums below: one of each is 140.
        Exec("INSERT IGNORE INTO ProductPrice(ProductID, SaleMode, ProductPrice, FromDate, ToDate, MainPrice) VALUES " &
             "(5001, 1, 100, '2000-01-01', '2099-12-31', 1), (5002, 1, 40, '2000-01-01', '2099-12-31', 1)")
    End Sub

    Private Sub Exec(ByVal sql As String)
        db.DBUtil.sqlExecute(sql, db.Conn)
    End Sub

    Private Function Rows(ByVal sql As String) As DataTable
        Return db.DBUtil.List(sql, db.Conn)
    End Function

    ''' <summary>A promotion (price group) linked to linkID and shop 1, discounting percent on the given products.</summary>
    Private Sub AddPromotion(ByVal priceGroupID As Integer, ByVal typeID As Integer, ByVal linkID As Integer, ByVal percent As Decimal,
                             Optional ByVal extraColumns As String = "", Optional ByVal extraValues As String = "", Optional ByVal productIDs As String = "5001,5002")
        ' extraColumns and extraValues are spliced in right after Activated, so each must start
        ' with a comma and list the same count in the same order; AllowOtherPromo and
        ' DiscountFromMinPriceToMax are always 1 here.
        Exec("INSERT INTO PromotionPriceGroup(PriceGroupID, TypeID, PromotionPriceName, PromotionCode, PercentDiscount, AllowOtherPromo, DiscountFromMinPriceToMax, PriceFromDate, Activated" & extraColumns & ") " &
             "VALUES (" & priceGroupID & ", " & typeID & ", 'Promo " & priceGroupID & "', 'PR" & priceGroupID & "', " & percent & ", 1, 1, '2000-01-01', 1" & extraValues & ")")
        ' linkID ties the promotion to what it serves: member promotions pass the member group ID,
        ' coupons and vouchers their voucher type ID, and price promotions 0.
        Exec("INSERT INTO PromotionLink(PriceGroupID, LinkID) VALUES (" & priceGroupID & ", " & linkID & ")")
        Exec("INSERT INTO PromotionShopLink(PriceGroupID, ShopID) VALUES (" & priceGroupID & ", 1)")
        ' One PromotionDiscount row per ID in the comma list, all with the same percent; price
        ' promotions pass "5001" or "5002" to limit the discount to one product.
        For Each productID As String In productIDs.Split(","c)
            Exec("INSERT INTO PromotionDiscount(PriceGroupID, ProductID, SaleMode, AmountOrPercent, DiscountPercent) VALUES (" & priceGroupID & ", " & productID & ", 1, 1, " & percent & ")")
        Next
    End Sub

    ''' <summary>An active member of the given member group (kept for later tests: INSERT IGNORE).</summary>
    Private Sub AddMember(ByVal memberID As Integer, ByVal groupID As Integer)
        ' INSERT IGNORE lets two members share a group, as members 5001 and 5002 do, and lets a
        ' later test add a member or group already there.
        Exec("INSERT IGNORE INTO MemberGroup(MemberGroupID, MemberGroupName) VALUES (" & groupID & ", 'Group " & groupID & "')")
        Exec("INSERT IGNORE INTO Members(MemberID, MemberCode, MemberFirstName, MemberLastName, MemberGroupID, Activated) VALUES (" &
             memberID & ", 'M" & memberID & "', 'Ann', 'Lee', " & groupID & ", 1)")
    End Sub

    ''' <summary>
    ''' Removes every row with PriceGroupID 5000 to 5999 from the six promotion tables, including
    ''' bonus products added by direct INSERT; each test calls it from Finally so a failed assertion
    ''' still removes its rows.
    ''' </summary>
    Private Sub RemovePromotions()
        For Each table As String In {"PromotionPriceGroup", "PromotionLink", "PromotionShopLink", "PromotionDiscount", "PromotionProducts", "PromotionBonusProduct"}
            Exec("DELETE FROM " & table & " WHERE PriceGroupID BETWEEN 5000 AND 5999")
        Next
    End Sub

    <Fact>
    Public Sub J22_MemberPromotionPriceGroupFollowsGroupAndTime()
        Try
            AddMember(5001, 5001)
            AddPromotion(5001, 1, 5001, 10)
            ' Group 5002: only from 18:00 to 22:00.
            AddPromotion(5002, 1, 5002, 20, ", PriceFromTime, PriceToTime", ", '2000-01-01 18:00:00', '2000-01-01 22:00:00'")
            ' Each FrontEnd carries its own transaction; this test adds no products and uses only
            ' its OrderModule and Trans.
            Dim fe As New FrontEnd(db)
            Dim noon As Date = Date.Today.AddHours(12)
            ' Arguments are the moment to test, the member group and the sale day; the result is
            ' the matching price group, or 0 when the group has none at that moment.
            Assert.Equal(5001, fe.OrderModule.GetMemberPromotionPriceGroupID(noon, 5001, Date.Today))
            Assert.Equal(0, fe.OrderModule.GetMemberPromotionPriceGroupID(noon, 5002, Date.Today))
            Assert.Equal(5002, fe.OrderModule.GetMemberPromotionPriceGroupID(Date.Today.AddHours(19), 5002, Date.Today))
            ' A group with no promotion.
            Assert.Equal(0, fe.OrderModule.GetMemberPromotionPriceGroupID(noon, 5999, Date.Today))
            ' The overload taking the transaction reads its OpenTime, so noon must be set before
            ' the call for the result to match the noon lookup above.
            fe.Trans.OpenTime = noon
            Assert.Equal(5001, fe.OrderModule.GetMemberPromotionPriceGroupID(fe.Trans, 5001, Date.Today))

            Dim promoList As List(Of Data_PromotionInfo) = Nothing
            Dim resultText As String = Nothing
            ' Member 5001 lists only the promotion of its own group; resultText is passed as the
            ' assertion message so a failure shows why, and it stays empty on success.
            Assert.True(fe.OrderModule.ListCurrentMemberPromotion(5001, promoList, resultText), resultText)
            Assert.Equal("", resultText)
            Assert.Equal(1, promoList.Count)
            Assert.Equal(5001, promoList(0).iPriceGroupID)
            Assert.Equal("Promo 5001", promoList(0).szPromotionName)
            Assert.Equal(DiscountType.Member, promoList(0).PromotionType)
        Finally
            RemovePromotions()
        End Try
    End Sub

    ''' <summary>A coupon type (TypeID 4) whose promotion (same id) discounts percent; requireMember marks it member-only.</summary>
    Private Sub AddCoupon(ByVal typeID As Integer, ByVal header As String, ByVal percent As Decimal, ByVal requireMember As Integer, Optional ByVal reuse As Integer = 1)
        ' The voucher type, its promotion and the promotion's link all share the same ID, and
        ' numbers 1 to 100 are valid for the type.
        Exec("INSERT INTO VoucherDetail(VoucherTypeID, TypeID, VoucherTypeName, VoucherHeader, ReuseCoupon, IsRequireMember, Activated) VALUES (" &
             typeID & ", 4, 'Coupon " & typeID & "', '" & header & "', " & reuse & ", " & requireMember & ", 1)")
        Exec("INSERT INTO VoucherRange(VoucherTypeID, StartNo, EndNo) VALUES (" & typeID & ", 1, 100)")
        AddPromotion(typeID, 4, typeID, percent)
    End Sub

    ''' <summary>The coupon (number 1) as the discount dialog leaves it in the transaction.</summary>
    Private Sub UseCoupon(ByVal fe As FrontEnd, ByVal typeID As Integer, ByVal inputID As Integer, Optional ByVal reuse As Integer = 1, Optional ByVal referenceNo As String = "")
        ' inputID must differ for each coupon of one sale, and PriceGroupID equals the type ID,
        ' matching the promotion AddCoupon created.
        Exec("INSERT INTO PayByVoucherFront(TransactionID, ComputerID, InputID, VoucherID, VoucherTypeID, VoucherComputerID, CouponVoucherNo, ReferenceNo, PriceGroupID, TypeID, ReuseCoupon) VALUES (" &
             fe.Trans.TransactionID & ", 1, " & inputID & ", 1, " & typeID & ", 1, 'C" & typeID & "/1', '" & referenceNo & "', " & typeID & ", 4, " & reuse & ")")
    End Sub

    Private Sub RemoveCoupons()
        ' Voucher rows are keyed by VoucherTypeID, so coupon types share the promotions' 5000-5999
        ' range and are removed here rather than in RemovePromotions.
        Exec("DELETE FROM VoucherDetail WHERE VoucherTypeID BETWEEN 5000 AND 5999")
        Exec("DELETE FROM VoucherRange WHERE VoucherTypeID BETWEEN 5000 AND 5999")
    End Sub

    <Fact>
    Public Sub J11_ResetMemberDropsMemberCouponsAndRecalculates()
        Try
            AddMember(5001, 5001)
            AddPromotion(5001, 1, 5001, 10)
            AddCoupon(5011, "C5011", 5, 1)
            AddCoupon(5012, "C5012", 5, 0)
            Dim fe As New FrontEnd(db)
            fe.Add("P5001")
            fe.Add("P5002")
            ' The member is set straight in the table; the refresh below loads it into
            ' TransactionDiscountDetail together with the two coupon rows.
            Exec("UPDATE OrderTransactionFront SET MemberDiscountID = 5001, MemberPriceGroupID = 5001 WHERE TransactionID = " & fe.Trans.TransactionID & " AND ComputerID = 1")
            UseCoupon(fe, 5011, 1)
            UseCoupon(fe, 5012, 2)
            Assert.True(fe.OrderModule.RefreshTransactionDiscountDetailAndSummary(True, True, fe.Trans))
            Assert.Equal(5001, fe.Trans.TransactionDiscountDetail.MemberDiscountID)
            Assert.Equal(5001, fe.Trans.TransactionDiscountDetail.MemberPriceGroupID)
            Assert.Equal(2, fe.Trans.TransactionDiscountDetail.CouponDetailList.Count)
            Assert.Equal(14D, fe.Trans.TransactionSummary.fDiscount_Member)

            ' Coupon 5011 was made with requireMember 1 and 5012 with 0, which decides which one
            ' the reset removes.
            Assert.True(fe.OrderModule.ResetMemberDiscount(fe.Trans))
            Assert.Equal(0, fe.Trans.TransactionDiscountDetail.MemberDiscountID)
            Assert.Equal(0, fe.Trans.TransactionDiscountDetail.MemberPriceGroupID)
            Assert.Equal("", fe.Trans.TransactionDiscountDetail.MemberCode)
            ' The member-only coupon goes, from the list and the database; the other stays.
            Assert.Equal(1, fe.Trans.TransactionDiscountDetail.CouponDetailList.Count)
            Assert.Equal(5012, fe.Trans.TransactionDiscountDetail.CouponDetailList(0).PriceGroupID)
            ' WHERE suffix for this sale's rows on computer 1, reused by the queries below.
            Dim trans As String = " WHERE TransactionID = " & fe.Trans.TransactionID & " AND ComputerID = 1"
            Assert.Equal(5012, CInt(Rows("SELECT PriceGroupID FROM PayByVoucherFront" & trans).Rows(0)(0)))
            Assert.Equal(0, CInt(Rows("SELECT MemberDiscountID FROM OrderTransactionFront" & trans).Rows(0)(0)))
            ' The front end then recalculates: no member discount, the coupon's 5 % of each line.
            Assert.True(fe.OrderModule.RefreshTransactionDiscountDetailAndSummary(False, True, fe.Trans))
            Assert.Equal(0D, fe.Trans.TransactionSummary.fDiscount_Member)
            Assert.Equal(7D, fe.Trans.TransactionSummary.fDiscount_Coupon)
            ' The member discount is gone from the per-line price rows as well as from the
            ' summary.
            Assert.Equal(0D, CDec(Rows("SELECT SUM(MemberDiscount) FROM OrderDetailPriceCalculateTemp" & trans).Rows(0)(0)))
            Assert.Equal(7D, CDec(Rows("SELECT SUM(DiscountPrice) FROM OrderPromotionDiscountDetailFront" & trans & " AND PriceGroupID = 5012").Rows(0)(0)))
            ' With no member left, a second reset changes nothing.
            Assert.True(fe.OrderModule.ResetMemberDiscount(fe.Trans))
            Assert.Equal(1, fe.Trans.TransactionDiscountDetail.CouponDetailList.Count)
        Finally
            RemovePromotions()
            RemoveCoupons()
        End Try
    End Sub

    <Fact>
    Public Sub J11_NewMemberResetsOtherMembersPackageCouponAndRecalculates()
        Try
            AddMember(5001, 5001)
            AddMember(5002, 5001)
            AddCoupon(5013, "C5013", 10, 0, 5)
            ' The package is set up as fully used: its one voucher counted used, AlreadyUseAll 1,
            ' and a detail row with status 1 tied to this sale; the reset for another member sets
            ' all of these back to 0.
            Exec("INSERT INTO MemberPromotionPackage(PackageID, PromotionPackageID, MemberID, PackageDisplayName, FromDate, ToDate, AlreadyUseAll) VALUES ('PK5001', 5001, 5001, 'Birthday', '2000-01-01', '2099-12-31', 1)")
            Exec("INSERT INTO MemberPromotionPackageComponent(PackageID, VoucherTypeID, NoOfVoucher, NoOfUseVoucher) VALUES ('PK5001', 5013, 1, 1)")
            Dim fe As New FrontEnd(db)
            ' This row needs the sale's TransactionID, so it is written only after FrontEnd
            ' exists.
            Exec("INSERT INTO MemberPromotionPackageDetail(PackageID, DetailID, VoucherTypeID, VoucherID, PriceGroupID, PackageStatus, TransactionID, ComputerID, UseShopID) VALUES " &
                 "('PK5001', 1, 5013, 1, 5013, 1, " & fe.Trans.TransactionID & ", 1, 1)")
            fe.Add("P5001")
            fe.Add("P5002")
            ' The reference number is built from the values of the rows above: package PK5001,
            ' detail 1, member 5001 and promotion 5013.
            UseCoupon(fe, 5013, 1, 5, "PK5001|1|5001|5013")
            Assert.True(fe.OrderModule.RefreshTransactionDiscountDetailAndSummary(True, True, fe.Trans))
            ' 10 % of 140 is 14.
            Assert.Equal(14D, fe.Trans.TransactionSummary.fDiscount_Coupon)

            ' The package's own member keeps its coupon.
            Assert.True(fe.OrderModule.CheckAndResetMemberPromotionPackageCurrentMemberAndReCalculateDiscount(fe.Trans, 5001))
            Assert.Equal(1, fe.Trans.TransactionDiscountDetail.CouponDetailList.Count)
            Assert.Equal(14D, fe.Trans.TransactionSummary.fDiscount_Coupon)

            ' Another member: the coupon goes back to the package and the discount is recalculated.
            Assert.True(fe.OrderModule.CheckAndResetMemberPromotionPackageCurrentMemberAndReCalculateDiscount(fe.Trans, 5002))
            Assert.Equal(0, fe.Trans.TransactionDiscountDetail.CouponDetailList.Count)
            Assert.Equal(0D, fe.Trans.TransactionSummary.fDiscount_Coupon)
            ' With no discount left the total is the plain 100 + 40.
            Assert.Equal(140D, fe.Trans.TransactionSummary.fGrandTotalPrice)
            Dim trans As String = " WHERE TransactionID = " & fe.Trans.TransactionID & " AND ComputerID = 1"
            Assert.Equal(0, Rows("SELECT * FROM PayByVoucherFront" & trans).Rows.Count)
            Assert.Equal(0, Rows("SELECT * FROM OrderPromotionDiscountDetailFront" & trans).Rows.Count)
            Dim detail As DataRow = Rows("SELECT * FROM MemberPromotionPackageDetail WHERE PackageID = 'PK5001'").Rows(0)
            Assert.Equal(0, CInt(detail("PackageStatus")))
            Assert.Equal(0, CInt(detail("TransactionID")))
            Assert.Equal(0, CInt(Rows("SELECT NoOfUseVoucher FROM MemberPromotionPackageComponent WHERE PackageID = 'PK5001'").Rows(0)(0)))
            Assert.Equal(0, CInt(Rows("SELECT AlreadyUseAll FROM MemberPromotionPackage WHERE PackageID = 'PK5001'").Rows(0)(0)))
        Finally
            RemovePromotions()
            RemoveCoupons()
            Exec("DELETE FROM MemberPromotionPackage WHERE PackageID = 'PK5001'")
            Exec("DELETE FROM MemberPromotionPackageComponent WHERE PackageID = 'PK5001'")
            Exec("DELETE FROM MemberPromotionPackageDetail WHERE PackageID = 'PK5001'")
        End Try
    End Sub

    <Fact>
    Public Sub J23_PriceRowsRebuiltAndPricePromotionWrittenToPromotionDetail()
        Try
            ' A price promotion (TypeID 2): P5001 sells at 20 % off.
            AddPromotion(5021, 2, 0, 20, "", "", "5001")
            Dim fe As New FrontEnd(db)
            fe.Add("P5001", 2)
            fe.Add("P5002")
            Assert.True(fe.OrderModule.RefreshTransactionOrderAndDiscountDetail(fe.Trans))
            Dim trans As String = " WHERE TransactionID = " & fe.Trans.TransactionID & " AND ComputerID = 1"
            ' Ordered by OrderID, so row 0 is order 1 (the two steaks) and row 1 is order 2 (the
            ' salad).
            Dim priceRows As String = "SELECT OrderID, FoodAmount, FoodPrice, CalculatePrice FROM OrderDetailPriceCalculateTemp" & trans & " ORDER BY OrderID"
            Assert.Equal(2, Rows(priceRows).Rows.Count)

            ' Nothing missing: nothing is rebuilt and nothing logged.
            Dim errorCount As Integer = CInt(Rows("SELECT COUNT(*) FROM ErrorDetail").Rows(0)(0))
            fe.OrderModule.CheckAndReCreateOrderDetailPriceCalculateTemp(fe.Trans)
            Assert.Equal(errorCount, CInt(Rows("SELECT COUNT(*) FROM ErrorDetail").Rows(0)(0)))

            ' Only the missing order's row is rebuilt; a kept row with a rounding type keeps the price a discount left.
            Exec("UPDATE OrderDetailPriceCalculateTemp SET ProductTotalPriceRoundingType = 1, CalculatePrice = 150" & trans & " AND OrderID = 1")
            Exec("DELETE FROM OrderDetailPriceCalculateTemp" & trans & " AND OrderID = 2")
            ' Arguments are the transaction ID and computer 1; the rebuilt salad row gets 40, its
            ' price with no promotion, while the kept steak row still holds 150.
            fe.OrderModule.ReCreateOrderDetailPriceCalculateTemp(fe.Trans.TransactionID, 1)
            Dim dt As DataTable = Rows(priceRows)
            Assert.Equal(2, dt.Rows.Count)
            Assert.Equal(2, CInt(dt.Rows(1)("OrderID")))
            Assert.Equal(40D, CDec(dt.Rows(1)("CalculatePrice")))
            Assert.Equal(150D, CDec(dt.Rows(0)("CalculatePrice")))

            ' The full check rebuilds every row, recalculates the discounts and logs the missing orders.
            Exec("DELETE FROM OrderDetailPriceCalculateTemp" & trans & " AND OrderID = 1")
            ' The row holding the edited 150 was deleted, so the full check rebuilds it from
            ' scratch and the recalculated total is 160 + 40 = 200; the newest ErrorDetail row
            ' names order 1.
            fe.OrderModule.CheckAndReCreateOrderDetailPriceCalculateTemp(fe.Trans)
            Assert.Equal(2, Rows(priceRows).Rows.Count)
            Assert.Equal(200D, fe.Trans.TransactionSummary.fGrandTotalPrice)
            Assert.Contains("(OrderID IN (1))", CStr(Rows("SELECT ErrorText FROM ErrorDetail ORDER BY ErrorID DESC LIMIT 1").Rows(0)(0)))

            ' The price promotion of P5001 goes into the order promotion detail: 2 x 20.
            Dim resultText As String = Nothing
            ' One row, for order detail 1, carries the whole 40.
            Assert.True(fe.OrderModule.InsertPricePromotionAndBonusProductIntoOrderPromotionDetail(fe.Trans, resultText), resultText)
            Assert.Equal("", resultText)
            dt = Rows("SELECT OrderDetailID, PriceGroupID, DiscountPrice FROM OrderPromotionDiscountDetailFront" & trans & " AND PriceGroupID = 5021")
            Assert.Equal(1, dt.Rows.Count)
            Assert.Equal(1, CInt(dt.Rows(0)("OrderDetailID")))
            Assert.Equal(40D, CDec(dt.Rows(0)("DiscountPrice")))
            ' Written again, it replaces its rows.
            Assert.True(fe.OrderModule.InsertPricePromotionAndBonusProductIntoOrderPromotionDetail(fe.Trans, resultText), resultText)
            Assert.Equal(1, Rows("SELECT * FROM OrderPromotionDiscountDetailFront" & trans & " AND PriceGroupID = 5021").Rows.Count)
        Finally
            RemovePromotions()
        End Try
    End Sub

    <Fact>
    Public Sub J21_BonusProductChosenInTheDialogWhenThePromotionIsEarned()
        Try
            ' Buy 2 steaks, get one salad free (every-N bonus, same product, by amount).
            AddPromotion(5061, 2, 0, 0, ", AmountType, NPromotionBaseOn, NPromotionAmountTypeProduct, ProductAmount, BonusProductAmount", ", 2, 1, 1, 2, 1", "5001")
            ' Bonus rows name the products the dialog offers; DiscountPercent 100 makes the chosen
            ' salad free.
            Exec("INSERT INTO PromotionBonusProduct(PriceGroupID, ProductID, AmountOrPercent, DiscountPercent) VALUES (5061, 5002, 1, 100)")
            Dim fe As New FrontEnd(db)
            fe.Add("P5001")
            ' Values seen inside the dialog handlers are copied out to these locals and checked
            ' after fe.Add returns; -1 and Nothing show a handler that never ran.
            Dim header As String = Nothing, amountLeft As String = Nothing, question As String = Nothing, productButton As String = Nothing, chosenRows As Integer = -1
            ' Registered before the second steak is added: only that fe.Add earns the promotion,
            ' and the assertions after it read what this handler saw on frmBonusProduct.
            Dialogs.Answer(Of frmBonusProduct)(
                Sub(f)
                    header = f.lblHeader.Text
                    amountLeft = f.txtAmountLeft.Text
                    productButton = f.cmdBonusProduct1.Text
                    ' Apply with nothing chosen asks first; No goes back to choosing.
                    Dialogs.Answer(Of POSAuthorizeAndMessageModule.FormMessageDialog)(
                        Sub(m)
                            question = m.lblMessage.Text
                            m.cmdNo.PerformClick()
                        End Sub)
                    f.xcmdAddBonusProduct.PerformClick()
                    f.cmdBonusProduct1.PerformClick()
                    ' Nothing is left to choose: a second click adds nothing.
                    f.cmdBonusProduct1.PerformClick()
                    chosenRows = f.xptAddBonusProduct.TableModel.Rows.Count
                    ' This second apply, with a choice made, adds the salad line checked below.
                    f.xcmdAddBonusProduct.PerformClick()
                End Sub)
            fe.Add("P5001")
            Assert.EndsWith("Promo 5061", header)
            Assert.Equal("1", amountLeft)
            Assert.Equal("Salad", productButton)
            Assert.NotNull(question)
            Assert.Equal(1, chosenRows)
            Dim trans As String = " WHERE TransactionID = " & fe.Trans.TransactionID & " AND ComputerID = 1"
            ' The bonus salad is its own order line: amount 1, price 0, tagged with promotion
            ' 5061.
            Dim bonus As DataTable = Rows("SELECT Amount, Price, RetailPrice, OrderStatusID, PromotionNPriceID FROM OrderDetailFront" & trans & " AND ProductID = 5002")
            Assert.Equal(1, bonus.Rows.Count)
            Assert.Equal(1D, CDec(bonus.Rows(0)("Amount")))
            Assert.Equal(0D, CDec(bonus.Rows(0)("Price")))
            Assert.Equal(5061, CInt(bonus.Rows(0)("PromotionNPriceID")))
            Assert.True(fe.OrderModule.RefreshTransactionOrderAndDiscountDetail(fe.Trans))
            ' Two steaks at 100 and a free salad give 200 after the full refresh.
            Assert.Equal(200D, fe.Trans.TransactionSummary.fGrandTotalPrice)

            ' The recheck of bonus lines is switched off in this version: the bonus line stays.
            fe.OrderModule.ReCheckBonusProductListInOrderDetail(fe.Trans.TransactionID, 1, fe.Trans.SaleDate)
            Assert.Equal(1, Rows("SELECT * FROM OrderDetailFront" & trans & " AND ProductID = 5002").Rows.Count)

            ' The next steak opens the bonus dialog again; a retail product (set type 3) taken there gets no
            ' order, and the room and staff held for the sale are let go.
            Exec("INSERT IGNORE INTO Products(ProductID, ProductCode, ProductName, ProductDeptID, ProductTypeID, ProductSet, VATType, HasServiceCharge, PrinterID, DiscountAllow, SaleMode1) VALUES " &
                 "(5003, 'P5003', 'Gift', 1, 1, 3, 1, 1, '1', 1, 1)")
            Exec("INSERT IGNORE INTO ProductPrice(ProductID, SaleMode, ProductPrice, FromDate, ToDate, MainPrice) VALUES (5003, 1, 30, '2000-01-01', '2099-12-31', 1)")
            ' A second bonus choice, 5003, also free at 100 %; the first button shows it, as Gift.
            Exec("INSERT INTO PromotionBonusProduct(PriceGroupID, ProductID, AmountOrPercent, DiscountPercent) VALUES (5061, 5003, 1, 100)")
            ' A held room and staff row for order 1, which the test expects gone once the gift is
            ' taken.
            Exec("INSERT INTO RoomStaffUseTemp(TransactionID, ComputerID, OrderDetailID, StaffID) VALUES (" & fe.Trans.TransactionID & ", 1, 1, 1)")
            Dialogs.Answer(Of frmBonusProduct)(
                Sub(f)
                    productButton = f.cmdBonusProduct1.Text
                    f.cmdBonusProduct1.PerformClick()
                    f.xcmdAddBonusProduct.PerformClick()
                End Sub)
            fe.Add("P5001")
            Assert.Equal("Gift", productButton)
            Assert.Equal(0, Rows("SELECT * FROM OrderDetailFront" & trans & " AND ProductID = 5003").Rows.Count)
            Assert.Equal(0, Rows("SELECT * FROM RoomStaffUseTemp" & trans).Rows.Count)
        Finally
            RemovePromotions()
        End Try
    End Sub

    <Fact>
    Public Sub J31_WebServiceListsCouponButtonsAndAppliesThem()
        Try
            ' A reusable coupon (numbers 1-100) that needs a reference number, 10 % off, on a fast-discount button.
            AddCoupon(5041, "C5041", 10, 0)
            Exec("UPDATE VoucherDetail SET RequireReferenceNo = 1 WHERE VoucherTypeID = 5041")
            ' Button Type 5 refers to the coupon by its header C5041; the listing reports the
            ' button under PriceGroupID 5041.
            Exec("INSERT INTO DiscountButton(ID, Type, Discount, CouponHeader, CouponTypeName, ButtonOrder, ButtonName) VALUES (5041, 5, 0, 'C5041', 'Coupon 5041', 1, 'Ten off')")
            Dim fe As New FrontEnd(db)
            fe.Add("P5001")
            fe.Add("P5002")
            Dim buttons As List(Of Data_DiscountButtonForMobilePOS) = Nothing
            Dim resultText As String = Nothing
            Assert.True(fe.OrderModule.GetFastDiscountButtonAndAppliedPromotionForWebService(fe.Trans.TransactionID, 1, buttons, resultText), resultText)
            Dim button As Data_DiscountButtonForMobilePOS = buttons.Single(Function(b) b.PriceGroupID = 5041)
            Assert.Equal("Ten off", button.ButtonName)
            ' PriceGroupMode equals the promotion TypeID, 4 here and 5 for the voucher below, and
            ' MaxAmount 100 matches the 100 numbers of range 1 to 100.
            Assert.Equal(4, button.PriceGroupMode)
            Assert.Equal(1, button.HasReferenceNo)
            Assert.Equal(100, button.MaxAmount)
            Assert.Equal(0, button.TotalApplied)

            ' Applied only for the summary: the summary shows it, the transaction keeps no coupon.
            Assert.True(fe.OrderModule.AppliedDiscountForTransactionSummaryForWebService(fe.Trans, {5041}, {"R1"}, True, resultText), resultText)
            Assert.Equal(14D, fe.Trans.TransactionSummary.fDiscount_Coupon)
            Dim trans As String = " WHERE TransactionID = " & fe.Trans.TransactionID & " AND ComputerID = 1"
            Assert.Equal(0, Rows("SELECT * FROM PayByVoucherFront" & trans).Rows.Count)

            ' Applied twice for good: two coupons with their reference numbers, listed as applied.
            Assert.True(fe.OrderModule.AppliedDiscountForTransactionSummaryForWebService(fe.Trans, {5041, 5041}, {"R1", "R2"}, False, resultText), resultText)
            Assert.Equal(2, fe.Trans.TransactionDiscountDetail.CouponDetailList.Count)
            Assert.Equal(2, Rows("SELECT * FROM PayByVoucherFront" & trans).Rows.Count)
            ' Listed again after the permanent apply, the button counts both coupons and returns
            ' their reference numbers.
            Assert.True(fe.OrderModule.GetFastDiscountButtonAndAppliedPromotionForWebService(fe.Trans.TransactionID, 1, buttons, resultText), resultText)
            button = buttons.Single(Function(b) b.PriceGroupID = 5041)
            Assert.Equal(2, button.TotalApplied)
            ' The reference list is sorted before comparing, since its order is not relied on.
            Assert.Equal({"R1", "R2"}, button.AppliedReferenceNoList.OrderBy(Function(r) r))

            ' A voucher of 30 (numbers 7-8, not reusable) next to the coupon, on its own button.
            Exec("INSERT INTO VoucherDetail(VoucherTypeID, TypeID, VoucherTypeName, VoucherHeader, Activated) VALUES (5042, 5, 'Voucher 5042', 'V5042', 1)")
            Exec("INSERT INTO VoucherRange(VoucherTypeID, StartNo, EndNo) VALUES (5042, 7, 8)")
            AddPromotion(5042, 5, 5042, 0, ", DiscountAmount", ", 30")
            Exec("INSERT INTO DiscountButton(ID, Type, Discount, CouponHeader, CouponTypeName, ButtonOrder, ButtonName) VALUES (5042, 6, 0, 'V5042', 'Voucher 5042', 2, 'Voucher 30')")
            ' This call replaces the two coupons with one coupon and one voucher, as the two
            ' PayByVoucherFront rows counted later show; the total is 140 - 14 - 30 = 96.
            Assert.True(fe.OrderModule.AppliedDiscountForTransactionSummaryForWebService(fe.Trans, {5041, 5042}, {"R1", ""}, False, resultText), resultText)
            Assert.Equal(14D, fe.Trans.TransactionSummary.fDiscount_Coupon)
            Assert.Equal(30D, fe.Trans.TransactionSummary.fDiscount_Voucher)
            Assert.Equal(96D, fe.Trans.TransactionSummary.fGrandTotalPrice)
            Assert.True(fe.OrderModule.GetFastDiscountButtonAndAppliedPromotionForWebService(fe.Trans.TransactionID, 1, buttons, resultText), resultText)
            button = buttons.Single(Function(b) b.PriceGroupID = 5042)
            Assert.Equal(5, button.PriceGroupMode)
            Assert.Equal(1, button.TotalApplied)
            ' Applied again, the sale keeps its own number 7; a second sale gets 8, a third none.
            Assert.True(fe.OrderModule.AppliedDiscountForTransactionSummaryForWebService(fe.Trans, {5041, 5042}, {"R1", ""}, False, resultText), resultText)
            Assert.Equal("V5042/7", Assert.Single(fe.Trans.TransactionDiscountDetail.VoucherDetailList).VoucherNo)
            Dim second As New FrontEnd(db)
            second.Add("P5001")
            Assert.True(second.OrderModule.AppliedDiscountForTransactionSummaryForWebService(second.Trans, {5042}, {""}, False, resultText), resultText)
            Assert.Equal("V5042/8", Assert.Single(second.Trans.TransactionDiscountDetail.VoucherDetailList).VoucherNo)
            Dim third As New FrontEnd(db)
            third.Add("P5001")
            ' Range 7 to 8 now has no free number, so the call fails and the result text names the
            ' voucher header in brackets.
            Assert.False(third.OrderModule.AppliedDiscountForTransactionSummaryForWebService(third.Trans, {5042}, {""}, False, resultText))
            Assert.Contains("(V5042)", resultText)

            ' An unknown promotion is refused and named, and so are more vouchers than are left; the sale
            ' keeps its coupon and voucher and their discounts.
            Assert.False(fe.OrderModule.AppliedDiscountForTransactionSummaryForWebService(fe.Trans, {5999}, {""}, False, resultText))
            Assert.Contains("(5999)", resultText)
            Assert.False(fe.OrderModule.AppliedDiscountForTransactionSummaryForWebService(fe.Trans, {5041, 5042, 5042}, {"R1", "", ""}, False, resultText))
            Assert.Contains("(V5042)", resultText)
            ' Still one coupon row and one voucher row from the last successful apply.
            Assert.Equal(2, Rows("SELECT * FROM PayByVoucherFront" & trans).Rows.Count)
            Assert.True(fe.OrderModule.RefreshTransactionOrderAndDiscountDetail(fe.Trans))
            Assert.Equal(14D, fe.Trans.TransactionSummary.fDiscount_Coupon)
            Assert.Equal(30D, fe.Trans.TransactionSummary.fDiscount_Voucher)
        Finally
            RemovePromotions()
            RemoveCoupons()
            Exec("DELETE FROM DiscountButton WHERE ID BETWEEN 5000 AND 5999")
            Exec("DELETE FROM Vouchers WHERE VoucherTypeID BETWEEN 5000 AND 5999")
        End Try
    End Sub

    <Fact>
    Public Sub J35_SeniorCitizenDetailsAskedOnceAndTheirShareExempted()
        Dim hadSCD As Boolean = FrontUtil.clsUtilData.POSHasSCDPromotion
        Dim scdFields As DataTable = pRoMiSeUtil.pRoMiSeUtil.dtSCDDiscountOrderDetailField
        Try
            FrontUtil.clsUtilData.POSHasSCDPromotion = True
            ' As the front end does: the columns of SCDDiscount_OrderDetail.
            pRoMiSeUtil.pRoMiSeUtil.dtSCDDiscountOrderDetailField = Rows("SELECT * FROM SCDDiscount_OrderDetail LIMIT 0")
            AddMember(5051, 5051)
            ' Member promotion 5051 at 10 % with IsSCDExemptVAT 1, the exempt kind that makes the
            ' check ask for senior-citizen details.
            AddPromotion(5051, 1, 5051, 10, ", IsSCDExemptVAT", ", 1")
            Dim fe As New FrontEnd(db)
            fe.Add("P5001")
            fe.Add("P5002")
            Dim trans As String = " WHERE TransactionID = " & fe.Trans.TransactionID & " AND ComputerID = 1"
            ' NoCustomer 2 is set in the table and on the in-memory transaction alike.
            Exec("UPDATE OrderTransactionFront SET MemberDiscountID = 5051, MemberPriceGroupID = 5051, NoCustomer = 2" & trans)
            fe.Trans.NoCustomer = 2
            Assert.True(fe.OrderModule.RefreshTransactionDiscountDetailAndSummary(True, False, fe.Trans))

            ' One senior citizen of the two customers; OK with nobody entered yet is refused with a warning.
            Dim shownNumber As String = Nothing, warning As String = Nothing
            ' The handlers nest in the order the forms appear: the count form, then the details
            ' form opened from its OK, then the warning raised by the first OK on an empty details
            ' form.
            Dialogs.Answer(Of frmNumberOfSCD)(
                Sub(n)
                    n.nudNumberSCD.Value = 1
                    n.xcmdOk.PerformClick()
                    Dialogs.Answer(Of frmSCDDiscountDetail)(
                        Sub(f)
                            shownNumber = f.txtNoOfSCD.Text
                            Dialogs.Answer(Of POSAuthorizeAndMessageModule.FormMessageDialog)(
                                Sub(m)
                                    warning = m.lblMessage.Text
                                    m.cmdOK.PerformClick()
                                End Sub)
                            f.xcmdOk.PerformClick()
                            ' The name is entered with spaces around it and stored as "Mia", so it
                            ' is trimmed on save.
                            f.txtFirstName.Text = " Mia "
                            f.txtLastName.Text = "Tan"
                            f.txtCitizenID.Text = "3101234567890"
                            f.cmdAddUpdateSCDDetail.PerformClick()
                            f.xcmdOk.PerformClick()
                        End Sub)
                End Sub)
            ' This call opens the dialogs answered above and writes one SCDDiscount_Detail row
            ' tied to promotion 5051.
            fe.OrderModule.SCDDiscount_CheckTransactionForSCDDetail(fe.Trans)
            Assert.Equal("1", shownNumber)
            Assert.Contains("1", warning)
            Dim dt As DataTable = Rows("SELECT * FROM SCDDiscount_Detail" & trans)
            Assert.Equal(1, dt.Rows.Count)
            Assert.Equal("Mia", dt.Rows(0)("FirstName"))
            Assert.Equal("3101234567890", CStr(dt.Rows(0)("CitizenID")))
            Assert.Equal(5051, CInt(dt.Rows(0)("PriceGroupID")))

            ' Once entered, the details are not asked again; the discount exempts half of what the promotion covers.
            fe.OrderModule.SCDDiscount_CheckTransactionForSCDDetail(fe.Trans)
            Assert.True(fe.OrderModule.RefreshTransactionDiscountDetailAndSummary(False, True, fe.Trans))
            ' 10 % of 140 is 14; the two SCDDiscount_OrderDetail rows are one per order line.
            Assert.Equal(14D, fe.Trans.TransactionSummary.fDiscount_Member)
            Assert.Equal(2, Rows("SELECT * FROM SCDDiscount_OrderDetail" & trans).Rows.Count)
            ' (90 - 10) / 2 + (36 - 4) / 2
            Assert.Equal(56D, fe.Trans.TransactionSummary.fExemptVAT_SalePrice)
            ' With the holders' details gone again nothing is exempted.
            Exec("DELETE FROM SCDDiscount_Detail" & trans)
            Assert.True(fe.OrderModule.RefreshTransactionDiscountDetailAndSummary(False, True, fe.Trans))
            Assert.Equal(0D, fe.Trans.TransactionSummary.fExemptVAT_SalePrice)

            ' Without the exempt promotion the details go.
            Assert.True(fe.OrderModule.ResetMemberDiscount(fe.Trans))
            fe.OrderModule.SCDDiscount_CheckTransactionForSCDDetail(fe.Trans)
            Assert.Equal(0, Rows("SELECT * FROM SCDDiscount_Detail" & trans).Rows.Count)
        Finally
            FrontUtil.clsUtilData.POSHasSCDPromotion = hadSCD
            pRoMiSeUtil.pRoMiSeUtil.dtSCDDiscountOrderDetailField = scdFields
            RemovePromotions()
        End Try
    End Sub

    <Fact>
    Public Sub J34_NPromotionOrderConvertedToBonusProductAndBack()
        ' The conversion setting is shared static state; it is saved here and restored in Finally.
        Dim setting As FrontUtil.ConvertNPromoToBonusProductSetting = FrontUtil.clsUtilData.POSConvertNPromoToBonusProduct
        Try
            ' N-promotion on P5002: every 2 for 60 (price type 1: one price for the set), same product, by amount.
            AddPromotion(5031, 2, 0, 0, ", AmountType, NPromotionBaseOn, NPromotionAmountTypeProduct, ProductAmount, PriceType, DiscountAmount", ", 1, 1, 1, 2, 1, 60", "5002")
            ' Conversion is turned on for promotion 5031 alone.
            FrontUtil.clsUtilData.POSConvertNPromoToBonusProduct = New FrontUtil.ConvertNPromoToBonusProductSetting With {.IsConvertData = True, .ConvertNPromotionID = {5031}}
            Dim fe As New FrontEnd(db)
            fe.Add("P5002", 3)
            fe.Add("P5001")
            Assert.Equal(20D, fe.Trans.TransactionSummary.fDiscount_PriceNPromotion)
            Assert.Equal(200D, fe.Trans.TransactionSummary.fGrandTotalPrice)
            Dim trans As String = " WHERE TransactionID = " & fe.Trans.TransactionID & " AND ComputerID = 1"
            Dim orders As String = "SELECT OrderDetailID, Amount, Price, OrderStatusID, PromotionNPriceID FROM OrderDetailFront" & trans & " AND ProductID = 5002 ORDER BY OrderDetailID"

            ' The two units of the set become a bonus line at 30 each, the third unit a line of its own.
            Assert.True(fe.OrderModule.Discount_ConvertNPromotionOrderToBonusProduct(fe.Trans, True))
            Dim dt As DataTable = Rows(orders)
            Assert.Equal(2, dt.Rows.Count)
            Assert.Equal(2D, CDec(dt.Rows(0)("Amount")))
            Assert.Equal(30D, CDec(dt.Rows(0)("Price")))
            Assert.Equal(5, CInt(dt.Rows(0)("OrderStatusID")))
            Assert.Equal(1D, CDec(dt.Rows(1)("Amount")))
            Assert.Equal(40D, CDec(dt.Rows(1)("Price")))
            Assert.Equal(3, fe.Trans.OrderList.Count)
            Assert.Equal(200D, fe.Trans.TransactionSummary.fGrandTotalPrice)

            ' And back: normal lines at their retail price again, which keep the N-promotion.
            Assert.True(fe.OrderModule.Discount_ConvertNPromotionOrderToBonusProduct(fe.Trans, False))
            dt = Rows(orders)
            For Each row As DataRow In dt.Rows
                Assert.Equal(1, CInt(row("OrderStatusID")))
                Assert.Equal(40D, CDec(row("Price")))
                Assert.Equal(5031, CInt(row("PromotionNPriceID")))
            Next
            Assert.Equal(200D, fe.Trans.TransactionSummary.fGrandTotalPrice)

            ' With the setting off nothing is converted, though the conversion rows are there again.
            FrontUtil.clsUtilData.POSConvertNPromoToBonusProduct = New FrontUtil.ConvertNPromoToBonusProductSetting
            Assert.True(fe.OrderModule.Discount_ConvertNPromotionOrderToBonusProduct(fe.Trans, True))
            Assert.Equal(1, CInt(Rows(orders).Rows(0)("OrderStatusID")))
        Finally
            FrontUtil.clsUtilData.POSConvertNPromoToBonusProduct = setting
            RemovePromotions()
        End Try
    End Sub
End Class
