' Stores and reads the per-order discount data that the front end keeps while it prices a
' transaction. The data sits in OrderPromotionDiscountDetailFront, OrderDetailPriceCalculateTemp
' and PayByVoucherFront, and the file also looks up coupon, voucher and redeem-point records. The
' typed Insert wrappers fix the TypeID and pass 0 for unused columns, then go through one private
' method. That method formats a value tuple with StringForInsertInOrderPromotionDetailFront and
' hands it to InsertGroupOfDataInOrderPromotionDetailFront, which adds the column list. The Update
' methods rewrite the running price columns of one order row, and some of them overwrite a column
' while others add to the stored amount. Every statement is built by string concatenation and run
' through the passed CDBUtil on the passed connection, and only one UpdateMemberDiscount overload
' takes a transaction.
Imports POSMySQL
Imports MySql.Data.MySqlClient
Imports pRoMiSeUtil.pRoMiSeUtil
Partial Class POSDiscountMySQL

#Region "Update Front"

    ''' <summary>
    ''' Records an NPrice discount for one order row with TypeID 2. VoucherID, LinkID, DiscountNo
    ''' and CalculateOrder are 0, and the NPrice group goes into PriceGroupID.
    ''' </summary>
    Public Shared Function InsertNPriceDiscountInOrderPromotionDetailFront(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objcnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer _
                                                    , ByVal orderDetailID As Integer, ByVal NPriceGroupID As Integer, ByVal discountPrice As [Decimal], ByVal priceAfterDiscount As [Decimal]) As Integer
        Return InsertDataInOrderPromotionDetailFront(dbUtil, objcnn, transID, transComID, orderDetailID, 0, 0, 2, 0, 0, NPriceGroupID, 0, discountPrice, priceAfterDiscount)
    End Function

    ''' <summary>
    ''' Records a staff discount row with TypeID 3. The staff role goes into LinkID and the staff
    ''' price group into PriceGroupID, while VoucherID and DiscountNo stay 0.
    ''' </summary>
    Public Shared Function InsertStaffDiscountInOrderPromotionDetailFront(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objcnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer _
                            , ByVal orderDetailID As Integer, ByVal staffRoleID As Integer, ByVal calculateOrder As Integer, ByVal staffPriceGroupID As Integer, ByVal discountPrice As [Decimal], ByVal priceAfterDiscount As [Decimal]) As Integer
        Return InsertDataInOrderPromotionDetailFront(dbUtil, objcnn, transID, transComID, orderDetailID, 0, staffRoleID, 3, 0, calculateOrder, staffPriceGroupID, 0, discountPrice, priceAfterDiscount)
    End Function

    ''' <summary>
    ''' Records a member discount row with TypeID 1. The member group is stored in LinkID and the
    ''' member price group in PriceGroupID, and VoucherID and DiscountNo are 0.
    ''' </summary>
    Public Shared Function InsertMemberDiscountInOrderPromotionDetailFront(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objcnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer _
                            , ByVal orderDetailID As Integer, ByVal memberGroupID As Integer, ByVal calculateOrder As Integer, ByVal memberPriceGroupID As Integer, ByVal discountPrice As [Decimal], ByVal priceAfterDiscount As [Decimal]) As Integer
        Return InsertDataInOrderPromotionDetailFront(dbUtil, objcnn, transID, transComID, orderDetailID, 0, memberGroupID, 1, 0, calculateOrder, memberPriceGroupID, 0, discountPrice, priceAfterDiscount)
    End Function

    ''' <summary>
    ''' Records an other-discount row with TypeID 6 and keeps the percentage in
    ''' OtherPercentDiscount. This is the only wrapper that passes a percent other than 0; every
    ''' other wrapper sends 0 there.
    ''' </summary>
    Public Shared Function InsertOtherDiscountInOrderPromotionDetailFront(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objcnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer _
                                                       , ByVal orderDetailID As Integer, ByVal calculateOrder As Integer, ByVal otherPercentDiscount As [Decimal], ByVal discountPrice As [Decimal], ByVal priceAfterDiscount As [Decimal]) As Integer
        Return InsertDataInOrderPromotionDetailFront(dbUtil, objcnn, transID, transComID, orderDetailID, 0, 0, 6, 0, calculateOrder, 0, otherPercentDiscount, discountPrice, priceAfterDiscount)
    End Function

    ''' <summary>
    ''' Uses the same TypeID 6 as the percent variant but fixes DiscountNo at 99 and the percent at
    ''' 0. Rows written here can therefore be told apart from percent rows by DiscountNo, which
    ''' UpdateDataInOrderPromotionDetailFront and GetPriceGroupID... both match on.
    ''' </summary>
    Public Shared Function InsertOtherAmountDiscountInOrderPromotionDetailFrontWhenDistributeToEachOther(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer _
                                                       , ByVal orderDetailID As Integer, ByVal calculateOrder As Integer, ByVal discountPrice As [Decimal], ByVal priceAfterDiscount As [Decimal]) As Integer
        Return InsertDataInOrderPromotionDetailFront(dbUtil, objCnn, transID, transComID, orderDetailID, 0, 0, 6, 99, calculateOrder, 0, 0, discountPrice, priceAfterDiscount)
    End Function

    ''' <summary>
    ''' Unlike the other wrappers, the caller chooses the TypeID here through discountTypeID, and
    ''' couponID and couponTypeID fill VoucherID and LinkID. The coupon rounding update searches for
    ''' TypeID 4, so only coupon rows written with that type take part in it.
    ''' </summary>
    Public Shared Function InsertCouponInOrderPromotionDetailFront(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objcnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer _
                        , ByVal orderDetailID As Integer, ByVal couponID As Integer, ByVal couponTypeID As Integer, ByVal discountTypeID As Integer, ByVal discountNo As Integer _
                        , ByVal calculateOrder As Integer, ByVal couponPriceGroupID As Integer, ByVal discountPrice As [Decimal], ByVal priceAfterDiscount As [Decimal]) As Integer
        Return InsertDataInOrderPromotionDetailFront(dbUtil, objcnn, transID, transComID, orderDetailID, couponID, couponTypeID, discountTypeID, discountNo, calculateOrder, couponPriceGroupID, 0, discountPrice, priceAfterDiscount)
    End Function

    ''' <summary>
    ''' Records a voucher row with TypeID fixed at 5, the type that the voucher rounding wrapper
    ''' searches for. voucherID goes to VoucherID and voucherTypeID goes to LinkID.
    ''' </summary>
    Public Shared Function InsertVoucherInOrderPromotionDetailFront(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objcnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer _
                       , ByVal orderDetailID As Integer, ByVal voucherID As Integer, ByVal voucherTypeID As Integer, ByVal discountNo As Integer _
                       , ByVal calculateOrder As Integer, ByVal voucherPriceGroupID As Integer, ByVal discountPrice As [Decimal], ByVal priceAfterDiscount As [Decimal]) As Integer
        Return InsertDataInOrderPromotionDetailFront(dbUtil, objcnn, transID, transComID, orderDetailID, voucherID, voucherTypeID, 5, discountNo, calculateOrder, voucherPriceGroupID, 0, discountPrice, priceAfterDiscount)
    End Function

    ''' <summary>
    ''' Shared single-row path for all the typed wrappers: it builds one value tuple and inserts it.
    ''' discountLinkID is written to the LinkID column and typeID to TypeID.
    ''' </summary>
    Private Shared Function InsertDataInOrderPromotionDetailFront(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objcnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal orderDetailID As Integer, ByVal voucherID As Integer, ByVal discountLinkID As Integer, ByVal typeID As Integer, ByVal discountNo As Integer, _
                                               ByVal calculateOrder As Integer, ByVal priceGroupID As Integer, ByVal otherPercentDiscount As [Decimal], ByVal discountPrice As [Decimal], ByVal priceAfterDiscount As [Decimal]) As Integer
        '**********************************************************************************************
        'DateTime:                                  31/OCT/2011
        'Explanation:                               it is updated detailed in NPriceGroupIDInOrder(NpriceGroupID => typeID,"Select PriceGroupID From OrderPromotionDiscountDetailFront  Where TransactionID = 22 And ComputerID = 1 And OrderDetailID = 22 And DiscountTypeID = 6 And DiscountNo = 1";
        'Insert Into OrderPromotionDiscountDetailFront(TransactionID, ComputerID, OrderDetailID,  DiscountTypeID, VoucherID, VoucherTypeID, PriceGroupID, DiscountNo, CalculateOrder, OtherPercentDiscount, DiscountPrice, PriceAfterDiscount) Values('(22,  1, 22,  6,  0,  0,  0,  2,0,0,0.00,2.30)
        'We want to update the NPrice but we find other things for updating=>DiscountTyeID=> Nothing wrong for logic I think it is changed for the beginning.I have just changed DiscountTyeID => TypeID easy for understanding.
        '                                                      
        'Note:                                      orderDetailID is an orderID!!!!!!!
        '**********************************************************************************************
        Dim StrInsert As String = StringForInsertInOrderPromotionDetailFront(transID, transComID, orderDetailID, voucherID, discountLinkID, typeID, discountNo, calculateOrder, priceGroupID, otherPercentDiscount, discountPrice, priceAfterDiscount)
        ' Reuses the multi-row insert with a group of one tuple, so the column list is written in
        ' only one place.
        Return InsertGroupOfDataInOrderPromotionDetailFront(dbUtil, objcnn, StrInsert)
    End Function

    ''' <summary>
    ''' Inserts one or more rows in a single statement. groupOfOrderPromo must hold tuples from
    ''' StringForInsertInOrderPromotionDetailFront, joined by commas when there are several, for
    ''' example "(1,1, 7, ...),(1,1, 8, ...)".
    ''' </summary>
    Public Shared Function InsertGroupOfDataInOrderPromotionDetailFront(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objcnn As MySqlConnection, ByVal groupOfOrderPromo As String) As Integer
        ' The column order here must match the order in which
        ' StringForInsertInOrderPromotionDetailFront writes its values. Changing one without the
        ' other shifts every value into the wrong column.
        Dim strInsert As String = "Insert Into OrderPromotionDiscountDetailFront(TransactionID, ComputerID, OrderDetailID,  VoucherID, LinkID, TypeID, DiscountNo, CalculateOrder, PriceGroupID, OtherPercentDiscount, DiscountPrice, PriceAfterDiscount) Values" + groupOfOrderPromo
        ' Returns whatever CDBUtil.sqlExecute returns; this method does not inspect the result.
        Return dbUtil.sqlExecute(strInsert, objcnn)
    End Function

    ''' <summary>
    ''' Formats one parenthesised value tuple by plain VB string concatenation. For transaction 22,
    ''' computer 1, order 22, TypeID 6 and DiscountNo 2, with VoucherID and LinkID 0, the text
    ''' starts "(22,1, 22, 0, 0, 6, 2, ".
    ''' </summary>
    Public Shared Function StringForInsertInOrderPromotionDetailFront(ByVal transID As Integer, ByVal transComID As Integer, ByVal orderDetailID As Integer, ByVal voucherID As Integer, ByVal discountLinkID As Integer, ByVal typeID As Integer, ByVal discountNo As Integer, _
                                              ByVal calculateOrder As Integer, ByVal priceGroupID As Integer, ByVal otherPercentDiscount As [Decimal], ByVal discountPrice As [Decimal], ByVal priceAfterDiscount As [Decimal]) As String
        ' Every value is an Integer or Decimal, so nothing is quoted. The order of the values is
        ' the contract shared with the column list in
        ' InsertGroupOfDataInOrderPromotionDetailFront.
        Return "(" & transID & "," & transComID & ", " & orderDetailID & ", " & voucherID & ", " & discountLinkID & ", " & typeID & ", " & discountNo & ", " & calculateOrder & ", " & priceGroupID & ", " & otherPercentDiscount & ", " & discountPrice & ", " & priceAfterDiscount & ")"
    End Function

    ''' <summary>
    ''' Replaces the two amounts on existing rows and never inserts, so nothing changes when no row
    ''' matches. VoucherID and LinkID are not part of the match, so every row that differs only in
    ''' those columns is overwritten together.
    ''' </summary>
    Public Shared Function UpdateDataInOrderPromotionDetailFront(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objcnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal orderDetailID As Integer, ByVal typeID As Integer _
                             , ByVal priceGroupID As Integer, ByVal discountNo As Integer, ByVal discountPrice As [Decimal], ByVal priceAfterDiscount As [Decimal]) As Integer

        ' The values are set outright rather than added, so callers must pass the full new
        ' DiscountPrice and PriceAfterDiscount, not a delta.
        Dim strUpdate As String = " Update OrderPromotionDiscountDetailFront " & _
                " Set DiscountPrice = " & discountPrice & ", " & _
                   "PriceAfterDiscount = " & priceAfterDiscount & _
                " Where TransactionID = " & transID & _
                    " AND ComputerID = " & transComID & _
                    " AND OrderDetailID = " & orderDetailID & _
                    " AND  TypeID = " & typeID & _
                    " AND PriceGroupID = " & priceGroupID & _
                    " AND DiscountNo = " & discountNo
        Return dbUtil.sqlExecute(strUpdate, objcnn)

    End Function

    ''' <summary>
    ''' Finds the price group of an existing discount row, skipping rows whose DiscountPrice is 0.
    ''' Its result can be passed back as priceGroupID to UpdateDataInOrderPromotionDetailFront,
    ''' which needs the price group to match the row.
    ''' </summary>
    Public Shared Function GetPriceGroupIDInOrderPromotionDetailFrontForUpdatePriceDiscount(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, _
                           ByVal objcnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal orderDetailID As Integer, ByVal typeID As Integer, ByVal discountNo As Integer) As Integer
        '**********************************************************************************************
        'DateTime:                                  31/OCT/2011
        'Explanation:                               Just fix to new variable for easy for reading.And it occurs bug for the beginning.
        'Param:                                     DiscountTypeID is typeID.
        '                                                      
        'Note:                                      orderDetailID is an orderID.Not productID.
        '**********************************************************************************************
        Dim strSelect As String = "Select PriceGroupID From OrderPromotionDiscountDetailFront " & _
                        " Where TransactionID = " & transID & _
                    " AND ComputerID = " & transComID & _
                    " AND OrderDetailID = " & orderDetailID & _
                    " AND  TypeID = " & typeID & _
                    " AND DiscountNo = " & discountNo & _
                    " AND DiscountPrice <> 0 "
        ' Rows(0) is read only after the empty check below, so a missing row does not index an
        ' empty table.
        Dim dtData As DataTable = dbUtil.List(strSelect, objcnn)
        ' When no row matches, the method returns 0, which callers cannot tell apart from a stored
        ' PriceGroupID of 0.
        If dtData.Rows.Count = 0 Then
            Return 0
        End If
        ' The query has no ORDER BY, so when several rows match, the database decides which one
        ' comes first. The column value is converted implicitly to the Integer return type.
        Return dtData.Rows(0)("PriceGroupID")
    End Function

    ''' <summary>
    ''' Adds promoPrice to the running PricePromotionDiscount but replaces CalculatePrice and
    ''' DiscountAllow. For example, a stored 5.00 with promoPrice 2.00 and calPrice 18.00 gives
    ''' PricePromotionDiscount 7.00 and CalculatePrice 18.00, and a repeated call adds another 2.00.
    ''' </summary>
    Public Shared Function UpdatePriceNPromotionDiscount(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objcnn As MySqlConnection, ByVal promoPrice As [Decimal] _
                                                      , ByVal calPrice As [Decimal], ByVal transID As Integer, ByVal transComID As Integer, ByVal orderID As Integer, ByVal discountAllow As Integer) As Integer
        Dim strUpdateMemberDis As String = " Update OrderDetailPriceCalculateTemp " & _
                                    " Set PricePromotionDiscount = PricePromotionDiscount + " & promoPrice & _
                                  "     ,CalculatePrice = " & calPrice & _
                                  "     ,DiscountAllow = " & discountAllow & _
                                " Where TransactionID = " & transID & _
                                " AND ComputerID = " & transComID & _
                                " AND    OrderID = " & orderID
        Return dbUtil.sqlExecute(strUpdateMemberDis, objcnn)
    End Function

    ''' <summary>
    ''' Applies the rounding difference to coupon discounts, which use TypeID 4 in both tables.
    ''' </summary>
    Public Shared Function UpdateCouponDiscountInPayByVoucherFrontAndOrderPromotionDiscountForRounding(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, _
                        ByVal objcnn As MySqlConnection, ByVal orderID As Integer, ByVal transID As Integer, ByVal transComID As Integer, ByVal diffAmountFromRounding As [Decimal]) As Integer
        Return UpdatePayByVoucherFrontAndOrderPromotionDiscountForRounding(dbUtil, objcnn, orderID, transID, transComID, diffAmountFromRounding, 4)
    End Function

    ''' <summary>
    ''' Applies the rounding difference to voucher discounts, which use TypeID 5 in both tables.
    ''' </summary>
    Public Shared Function UpdateVoucherDiscountInPayByVoucherFrontAndOrderPromotionDiscountForRounding(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, _
                         ByVal objcnn As MySqlConnection, ByVal orderID As Integer, ByVal transID As Integer, ByVal transComID As Integer, ByVal diffAmountFromRounding As [Decimal]) As Integer
        Return UpdatePayByVoucherFrontAndOrderPromotionDiscountForRounding(dbUtil, objcnn, orderID, transID, transComID, diffAmountFromRounding, 5)
    End Function

    ''' <summary>
    ''' Runs two independent steps. First it moves the rounding difference onto one discount row of
    ''' this order, then onto one pay-by-voucher row of the transaction. Each step is skipped when
    ''' no row qualifies, and the second step runs even when the first found nothing.
    ''' </summary>
    Private Shared Function UpdatePayByVoucherFrontAndOrderPromotionDiscountForRounding(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objcnn As MySqlConnection, ByVal orderID As Integer, ByVal transID As Integer, ByVal transComID As Integer, ByVal diffAmountFromRounding As [Decimal], ByVal typeID As Integer) As Integer
        '**********************************************************************************************
        'DateTime:                                  31/OCT/2011
        'Param:                                     typeID:=4 is coupondiscount in payByVoucherFront and OrderPromotionDiscountDetailFront.
        '                                           typeID:=5 is voucherDiscount in PayByVoucherFront and OrderPromotionDiscountDetailFront.  
        'Note:                                      orderDetailID is an orderID.Not productID.
        '                                           There is diffrent between update User and others place.Becasue this place will run after checking price of Order click so it will have no #CouponDeleted one.
        '**********************************************************************************************
        Dim DtData As DataTable
        Dim StrSelect As String
        ' The DESC ordering makes row 0 the qualifying row with the highest DiscountNo and a
        ' positive discount for this order and type. That single row takes the whole difference.
        StrSelect = " Select * From OrderPromotionDiscountDetailFront " & _
                         " Where TransactionID = " & transID & _
                     " AND ComputerID = " & transComID & _
                     " AND   OrderDetailID = " & orderID & _
                     " AND TypeID = " & typeID & _
                     " AND DiscountPrice > 0 " & _
                 " Order By DiscountNo DESC " '.This ascending no result from buble sort.Does not use max function do it much more times.

        ' Reads all columns because the update needs VoucherID, LinkID and DiscountNo from the
        ' chosen row to pin its WHERE clause.
        DtData = dbUtil.List(StrSelect, objcnn)
        If DtData.Rows.Count <> 0 Then
            ' The rounding difference is added to the discount and taken from the price after
            ' discount. Example: with a difference of 0.01, DiscountPrice 10.24 becomes 10.25 and
            ' PriceAfterDiscount 89.76 becomes 89.75. A negative difference moves both the other
            ' way. The WHERE matches on VoucherID, LinkID, TypeID and DiscountNo, so only the
            ' chosen row of this order gets the difference.
            StrSelect = "Update OrderPromotionDiscountDetailFront" & _
                          " Set DiscountPrice = DiscountPrice + " & diffAmountFromRounding & ", " & _
                              " PriceAfterDiscount = PriceAfterDiscount - " & diffAmountFromRounding & _
                           " Where TransactionID = " & transID & _
                              " AND ComputerID = " & transComID & _
                              " AND " & _
                                   "  OrderDetailID = " & orderID & _
                                   " AND VoucherID = " & DtData.Rows(0)("VoucherID") & _
                                   " AND " & _
                                   "  LinkID = " & DtData.Rows(0)("LinkID") & _
                                   " AND TypeID = " & typeID & _
                                   " AND DiscountNo = " & DtData.Rows(0)("DiscountNo")
            dbUtil.sqlExecute(StrSelect, objcnn)
        End If

        '' No Need to Update reverse to table OrderPromotionDiscountDetailFront for Updating premium product.
        StrSelect = " Select * From PayByVoucherFront " & _
                         " Where TransactionID = " & transID & _
                     " AND ComputerID = " & transComID & _
                     " AND   TypeID = " & typeID & _
                     " AND UsedAmount > 0 " & _
                 " Order By InputID DESC " '.This ascending no result from buble sort.Does not use max function do it much more times.

        ' This query filters PayByVoucherFront by transaction, computer and type only, not by
        ' order. The row with the highest InputID and UsedAmount above 0 takes the difference; for
        ' example, a difference of 0.01 turns UsedAmount 50.00 into 50.01.
        DtData = dbUtil.List(StrSelect, objcnn)
        If DtData.Rows.Count <> 0 Then
            ' Only UsedAmount moves here, with no paired price column reduced as in the discount
            ' row. Matching on InputID, VoucherID and VoucherTypeID ties the update to the row
            ' chosen above.
            StrSelect = " Update PayByVoucherFront " & _
                          " Set UsedAmount = UsedAmount + " & diffAmountFromRounding & _
                           " Where TransactionID = " & transID & _
                              " AND ComputerID = " & transComID & _
                              " AND " & _
                                   "  InputID = " & DtData.Rows(0)("InputID") & _
                                   " AND VoucherID = " & DtData.Rows(0)("VoucherID") & _
                                   " AND " & _
                                   "  VoucherTypeID = " & DtData.Rows(0)("VoucherTypeID")
            dbUtil.sqlExecute(StrSelect, objcnn)
        End If
    End Function

    ''' <summary>
    ''' Overwrites the member columns rather than adding to them, so a second call replaces the
    ''' earlier member discount. It also sets both CalculatePrice and PriceBeforeAppliedNewVoucher
    ''' to calPrice, so the two columns are equal after the call. It runs outside any transaction.
    ''' </summary>
    Public Shared Function UpdateMemberDiscount(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objcnn As MySqlConnection, ByVal orderID As Integer, ByVal transID As Integer, ByVal transComID As Integer, ByVal memberDiscountPercent As [Decimal], ByVal memberDiscountAmount As [Decimal], ByVal calMemberDiscount As [Decimal], ByVal calPrice As [Decimal]) As Integer
        '**********************************************************************************************
        'DateTime:                                  31/OCT/2011
        'Param:                                     orderID is primary of OrderDetailPriceCalculateTemp.
        '                                           
        'Note:                                      orderDetailID is an orderID.Not productID.
        '                                           
        '**********************************************************************************************
        Dim strUpdateMemberDis As String = "Update OrderDetailPriceCalculateTemp Set CalculatePrice = " & calPrice & _
                                         ",    PriceBeforeAppliedNewVoucher = " & calPrice & _
                                         ",    MemberDiscount = " & calMemberDiscount & _
                                         ",    MemberPercent = " & memberDiscountPercent & _
                                         ", MemberAmount = " & memberDiscountAmount & _
                          " Where OrderID = " & orderID & _
                                    " AND TransactionID = " & transID & _
                                    " AND ComputerID = " & transComID
        Return dbUtil.sqlExecute(strUpdateMemberDis, objcnn)
    End Function

    ''' <summary>
    ''' Adds useAmount to VoucherDiscount and replaces CalculatePrice with priceLeft. For example,
    ''' VoucherDiscount 3.00, useAmount 2.00 and priceLeft 15.00 give 5.00 and 15.00. Unlike the
    ''' member, staff, coupon and other-percent updates, it leaves PriceBeforeAppliedNewVoucher
    ''' untouched.
    ''' </summary>
    Public Shared Function UpdateVoucherDiscount(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objcnn As MySqlConnection, ByVal priceLeft As [Decimal], ByVal useAmount As [Decimal], ByVal orderID As Integer, ByVal transID As Integer, ByVal transComID As Integer) As Integer
        Dim strUpdateMemberDis As String = "Update OrderDetailPriceCalculateTemp " & _
                                 " Set CalculatePrice = " & priceLeft & _
                                        ",      VoucherDiscount = VoucherDiscount + " & useAmount & _
                     " Where OrderID = " & orderID & _
                     " AND TransactionID = " & transID & _
                     " AND ComputerID = " & transComID

        Return dbUtil.sqlExecute(strUpdateMemberDis, objcnn)
    End Function

    ''' <summary>
    ''' Runs the same statement as the other UpdateMemberDiscount overload, but inside objTrans, so
    ''' it commits or rolls back with the caller's other work. ADO.NET requires objcnn to be the
    ''' connection on which that transaction was begun.
    ''' </summary>
    Public Shared Function UpdateMemberDiscount(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objcnn As MySqlConnection _
                                       , ByVal objTrans As MySqlTransaction, ByVal orderID As Integer, ByVal transID As Integer, ByVal transComID As Integer _
                                       , ByVal memberDiscountPercent As [Decimal], ByVal memberDiscountAmount As [Decimal], ByVal calMemberDiscount As [Decimal] _
                                       , ByVal calPrice As [Decimal]) As Integer
        '**********************************************************************************************
        'DateTime:                                  31/OCT/2011
        'Param:                                     orderID is primary of OrderDetailPriceCalculateTemp.
        '                                           
        'Note:                                      orderDetailID is an orderID.Not productID.
        '                                           
        '**********************************************************************************************
        Dim strUpdateMemberDis As String = "Update OrderDetailPriceCalculateTemp Set CalculatePrice = " & calPrice & _
                                          ",    PriceBeforeAppliedNewVoucher = " & calPrice & _
                                          ",    MemberDiscount = " & calMemberDiscount & _
                                          ",    MemberPercent = " & memberDiscountPercent & _
                                          ", MemberAmount = " & memberDiscountAmount & _
                         " Where OrderID = " & orderID & _
                                     " AND TransactionID = " & transID & _
                                     " AND ComputerID = " & transComID
        Return dbUtil.sqlExecute(strUpdateMemberDis, objcnn, objTrans)
    End Function

    ''' <summary>
    ''' Overwrites StaffDiscount and sets both price columns to calPrice. A second call replaces the
    ''' earlier staff amount instead of adding to it.
    ''' </summary>
    Public Shared Function UpdateStaffDiscount(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objcnn As MySqlConnection, ByVal orderID As Integer, ByVal transID As Integer, ByVal transComID As Integer, ByVal calStaffDiscount As [Decimal], ByVal calPrice As [Decimal]) As Integer
        '**********************************************************************************************
        'DateTime:                                  31/OCT/2011
        'Param:                                     orderID is primary of OrderDetailPriceCalculateTemp.
        '                                           
        'Note:                                      orderDetailID is an orderID.Not productID.
        '                                           
        '**********************************************************************************************
        Dim strUpdateStaffDis As String = "Update OrderDetailPriceCalculateTemp Set CalculatePrice = " & calPrice & _
                                         ",    PriceBeforeAppliedNewVoucher = " & calPrice & _
                                         ",    StaffDiscount = " & calStaffDiscount & _
                                       " Where OrderID = " & orderID & _
                                                  " AND TransactionID = " & transID & _
                                                  " AND ComputerID = " & transComID
        Return dbUtil.sqlExecute(strUpdateStaffDis, objcnn)
    End Function

    ''' <summary>
    ''' CouponDiscount adds up across calls, while CouponPercent and CouponAmount keep only the
    ''' latest call's values. For example, calls with 4.00 and then 6.00 raise CouponDiscount by
    ''' 10.00, but CouponAmount afterwards shows only what the second call passed.
    ''' </summary>
    Public Shared Function UpdateCouponDiscount(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objcnn As MySqlConnection, ByVal orderID As Integer, ByVal transID As Integer, ByVal transComID As Integer, ByVal couponDiscountPercent As [Decimal] _
                                                          , ByVal couponDiscountAmount As [Decimal], ByVal calCouponDiscount As [Decimal], ByVal calPrice As [Decimal]) As Integer
        '**********************************************************************************************
        'DateTime:                                  31/OCT/2011
        'Param:                                     orderID is primary of OrderDetailPriceCalculateTemp.
        '                                           
        'Note:                                      orderDetailID is an orderID.Not productID.
        '                                           
        '**********************************************************************************************
        Dim strUpdateCouponDis As String = "Update OrderDetailPriceCalculateTemp Set CalculatePrice = " & calPrice & _
                                          ",    PriceBeforeAppliedNewVoucher = " & calPrice & _
                                          ",    CouponDiscount = CouponDiscount + " & calCouponDiscount & _
                                          ",    CouponPercent = " & couponDiscountPercent & _
                                          ", CouponAmount = " & couponDiscountAmount & _
                                          " Where OrderID = " & orderID & _
                                                   " AND TransactionID = " & transID & _
                                                   " AND ComputerID = " & transComID

        Return dbUtil.sqlExecute(strUpdateCouponDis, objcnn)
    End Function

#End Region

#Region "Setting Discount For Front"

#Region "Coupon Voucher No"

    ''' <summary>
    ''' Finds other transactions that already used this coupon or voucher number, in PayByVoucher
    ''' joined to its OrderTransaction or in PayByVoucherFront. The given transaction is excluded
    ''' from both halves, so an empty table means no other transaction holds the number.
    ''' </summary>
    Public Shared Function GetPayByVoucherFromCouponVoucherNo(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal couponVoucherNo As String, ByVal notFromTransactionID As Integer, ByVal notFromComputerID As Integer) As DataTable
        ' Builds the text "5, 8, 12, 13" for the NOT IN clause; PayByVoucher rows whose
        ' transaction has one of these statuses are not counted.
        Dim transactionStatusStr As String = CStr(5) & ", " & CStr(8) & ", " & CStr(12) & ", " & CStr(13)

        ' UNION removes duplicate TransactionID and ComputerID pairs, so a transaction found in
        ' both tables appears once. The number passes through ReplaceSuitableStringForSQL before
        ' it is quoted in each half.
        Dim strSql = "Select pv.TransactionID, pv.ComputerID From OrderTransaction ot, PayByVoucher pv Where ot.ComputerID = pv.ComputerID AND ot.TransactionID = pv.TransactionID" & _
                    " AND  ot.TransactionStatusID NOT IN (" & transactionStatusStr & ") AND  pv.CouponVoucherNo = '" & ReplaceSuitableStringForSQL(couponVoucherNo) & "'" & _
                    " AND  NOT (pv.TransactionID = " & notFromTransactionID & " AND pv.ComputerID = " & notFromComputerID & ") " & _
                    " UNION" & _
                    " Select pv.TransactionID, pv.ComputerID From PayByVoucherFront pv Where pv.CouponVoucherNo = '" & ReplaceSuitableStringForSQL(couponVoucherNo) & "'" & _
                    " AND  NOT (pv.TransactionID = " & notFromTransactionID & " AND pv.ComputerID = " & notFromComputerID & ")" & _
                    " "
        Return dbUtil.List(strSql, objCnn)
    End Function

    ''' <summary>
    ''' Returns every HistoryOfCreateCouponVoucher row whose CreateVoucherNo equals the given
    ''' number, or an empty table when there is none.
    ''' </summary>
    Public Shared Function GetHistoryOfCreateCouponVoucherFromCouponVoucherNo(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal couponVoucherNo As String) As DataTable
        Dim strSql As String = "Select * From HistoryOfCreateCouponVoucher Where CreateVoucherNo = '" & ReplaceSuitableStringForSQL(couponVoucherNo) & "' "
        Return dbUtil.List(strSql, objCnn)

    End Function

#End Region

#Region "Redeem Point"

    ''' <summary>
    ''' Returns the RedeemPointOrderTransaction rows whose PayFor columns point at the current
    ''' transaction and whose own keys are the redeem transaction. Only rows with
    ''' TransactionStatusID 2 or 9 are included.
    ''' </summary>
    Public Shared Function GetRedeemPointTransactionDiscountForThisTransaction(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer _
                                                                       , ByVal redeemTransID As Integer, ByVal redeemTransComID As Integer) As DataTable
        Dim strSql As String = "Select * From RedeemPointOrderTransaction Where PayForTransactionID = " & transID & " AND PayForComputerID = " & transComID & " AND " & _
                   " TransactionID = " & redeemTransID & " AND ComputerID = " & redeemTransComID & " AND  TransactionStatusID IN (" & CStr(2) & ", " & CStr(9) & ")"
        Return dbUtil.List(strSql, objCnn)
    End Function

#End Region

    ''' <summary>
    ''' Records a percent-type other discount. It overwrites OtherPercentDiscount and OtherPercent
    ''' and sets both price columns to calPrice. It also sets EachProductOtherDiscount to 0, which
    ''' clears any per-product other-discount amount on that order row.
    ''' </summary>
    Public Shared Function UpdateOtherDiscountPercentType(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objcnn As MySqlConnection, ByVal orderID As Integer, ByVal transID As Integer, ByVal transComID As Integer, ByVal percentDiscount As [Decimal], ByVal calOtherDiscount As [Decimal], ByVal calPrice As [Decimal]) As Integer
        Dim strUpdate As String = "Update OrderDetailPriceCalculateTemp Set CalculatePrice = " & calPrice & _
                                       ",    PriceBeforeAppliedNewVoucher = " & calPrice & _
                                       ",    OtherPercentDiscount  = " & calOtherDiscount & _
                                       ",    OtherPercent = " & percentDiscount & _
                                       ", EachProductOtherDiscount = 0 " & _
                        " Where OrderID = " & orderID & _
                                    " AND TransactionID = " & transID & _
                                    " AND ComputerID = " & transComID
        Return dbUtil.sqlExecute(strUpdate, objcnn)
    End Function

#End Region

End Class
