' Builds and runs MySQL statements that reset, snapshot and record discounts for one front-end
' transaction, always filtered by the TransactionID and ComputerID pair.
' RestoreCalculatePriceForCalculateDiscount rewinds OrderDetailPriceCalculateTemp rows to a chosen
' discount stage by reading the DiscountAllowBefore* columns. SaveAllDiscountAllowForThisDiscount
' fills those columns from DiscountAllow, so a stage's snapshot has to be saved before a later
' restore to that stage reads it. The PayByVoucherFront helpers delete rows by TypeID or reference
' number and insert voucher or coupon rows. Each insert takes its VALUES tuples from a matching
' StringFor* builder, and both check the same optional fields so the column list and the tuple
' stay aligned. Order ID lists arrive as ready comma-separated text and are spliced straight into
' IN clauses.
Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl
Imports pRoMiSeUtil.pRoMiSeUtil
Imports POSTypeClass
Partial Friend Class POSDiscountMySQL
    ''' <summary>
    ''' Deletes the transaction's promotion discount detail rows whose PriceGroupID is in
    ''' groupOfPromoID. That text is inserted verbatim into the IN clause, so the caller must pass
    ''' at least one ID; an empty string produces IN ().
    ''' </summary>
    Public Shared Function DeleteDataInOrderPromotionDetailFrontByPromoID(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal groupOfPromoID As String) As Integer
        Dim strSQL As String = "Delete From OrderPromotionDiscountDetailFront Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND PriceGroupID IN (" & groupOfPromoID & ") "
        dbUtil.sqlExecute(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' Passes an empty order list, so the restore covers every OrderDetailPriceCalculateTemp row of
    ''' the transaction.
    ''' </summary>
    Public Shared Function RestoreCalculatePriceForCalculateDiscount(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal calPricePromo As Boolean, ByVal calVoucherDiscount As Boolean, ByVal calMemberDiscount As Boolean, ByVal calStaffDiscount As Boolean, ByVal calCouponDiscount As Boolean, ByVal calOtherDiscount As Boolean, ByVal startCalculateDiscountAt As DiscountType) As Integer
        Return RestoreCalculatePriceForCalculateDiscount(dbUtil, objcnn, transID, transComID, "", calPricePromo, calVoucherDiscount, calMemberDiscount, calStaffDiscount, calCouponDiscount, calOtherDiscount, startCalculateDiscountAt)
    End Function

    ''' <summary>
    ''' A cal* flag set to True marks that discount for recalculation: its column is zeroed and left
    ''' out of the price. A False flag keeps the stored amount subtracted. startCalculateDiscountAt
    ''' picks which DiscountAllowBefore* snapshot is copied back into both DiscountAllow and
    ''' DiscountAllowSameLV. A non-empty strOrderID limits both updates to the listed orders.
    ''' </summary>
    Public Shared Function RestoreCalculatePriceForCalculateDiscount(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal strOrderID As String, ByVal calPricePromo As Boolean, ByVal calVoucherDiscount As Boolean, ByVal calMemberDiscount As Boolean, ByVal calStaffDiscount As Boolean, ByVal calCouponDiscount As Boolean, ByVal calOtherDiscount As Boolean, ByVal startCalculateDiscountAt As DiscountType) As Integer
        ' Collects a " - Column " term for every discount whose flag is False, and is reused in
        ' both UPDATE statements below.
        Dim strDiscont As String = ""
        Dim calVoucherDis$
        Dim calCouponDis$
        Dim calOther$
        Dim calMemDiscount$
        Dim calStaffDis$
        ' Each flag sets either a blank fragment or a "Column = 0," assignment. Only the False
        ' branch adds a subtraction term, so no discount column is both zeroed and subtracted.
        If calMemberDiscount = False Then
            calMemDiscount = " "
            strDiscont &= " - MemberDiscount "
        Else
            calMemDiscount = " MemberDiscount = 0,"
        End If
        Dim calallowSamelvl$, calallow$
        Dim strAllow$
        Dim strSQL$
        If calStaffDiscount = False Then
            calStaffDis = " "
            strDiscont &= " - StaffDiscount "
        Else
            calStaffDis = " StaffDiscount = 0,"
        End If
        If calCouponDiscount = False Then
            calCouponDis = " "
            strDiscont &= " - CouponDiscount "
        Else
            calCouponDis = " CouponDiscount = 0,"
        End If

        If calVoucherDiscount = False Then
            calVoucherDis = " "
            strDiscont &= " - VoucherDiscount "
        Else
            calVoucherDis = " VoucherDiscount = 0,"
        End If
        ' The other-discount flag governs two columns together, OtherPercentDiscount and
        ' EachProductOtherDiscount, which are subtracted or zeroed as a pair.
        If calOtherDiscount = False Then
            calOther = " "
            strDiscont &= " - OtherPercentDiscount - EachProductOtherDiscount "
        Else
            calOther = " OtherPercentDiscount = 0, EachProductOtherDiscount = 0,"
        End If
        ' Restores the allow flags captured by SaveAllDiscountAllowForThisDiscount for the stage
        ' where recalculation starts. DiscountAllowSameLV gets the same snapshot value as
        ' DiscountAllow.
        Select Case startCalculateDiscountAt
            Case DiscountType.Voucher
                calallow = ", DiscountAllow = DiscountAllowBeforeVoucher,  DiscountAllowSameLV = DiscountAllowBeforeVoucher "
            Case DiscountType.Member
                calallow = ", DiscountAllow = DiscountAllowBeforeMember,  DiscountAllowSameLV = DiscountAllowBeforeMember "
            Case DiscountType.Staff
                calallow = ", DiscountAllow = DiscountAllowBeforeStaff,  DiscountAllowSameLV = DiscountAllowBeforeStaff"
            Case DiscountType.Coupon
                calallow = ", DiscountAllow = DiscountAllowBeforeCoupon,  DiscountAllowSameLV = DiscountAllowBeforeCoupon"
            Case DiscountType.Other
                calallow = ", DiscountAllow = DiscountAllowBeforeOther,  DiscountAllowSameLV = DiscountAllowBeforeOther "
            ' A stage without its own snapshot column resets both allow flags to 1.
            Case Else
                calallow = ", DiscountAllow = 1, DiscountAllowSameLV = 1 "
        End Select
        ' strDiscont lists only the discounts that are not being recalculated, so those stay
        ' subtracted from the price while the recalculated ones are zeroed. For example, with only
        ' calMemberDiscount True the price becomes FoodTotalPrice - PricePromotionDiscount -
        ' StaffDiscount - CouponDiscount - VoucherDiscount - OtherPercentDiscount -
        ' EachProductOtherDiscount, and MemberDiscount is set to 0.
        strSQL = Trim("CalculatePrice = FoodTotalPrice - PricePromotionDiscount " & strDiscont & calallow & ", " & calMemDiscount & calStaffDis & calCouponDis & calVoucherDis & calOther)
        ' After Trim the SET list always ends in a comma. It comes either from the last "Column =
        ' 0," fragment or from the ", " after calallow when every flag is False, because the blank
        ' fragments are trimmed away. Dropping that comma keeps the statement valid before WHERE
        ' is appended.
        If Mid(strSQL, Len(strSQL)) = "," Then
            strSQL = Mid(strSQL, 1, Len(strSQL) - 1)
        End If
        ' The update touches only this transaction's rows. When strOrderID is given, it is matched
        ' against the OrderID column of the temp table.
        strSQL = "Update OrderDetailPriceCalculateTemp Set " & strSQL & " Where TransactionID = " & transID & " AND ComputerID = " & transComID
        If strOrderID <> "" Then
            strSQL &= " AND OrderID IN (" & strOrderID & ") "
        End If
        dbUtil.sqlExecute(strSQL, objcnn)
        ' Applies when price promotion is not recalculated. The listed rows are recomputed from
        ' FoodRetailPrice minus only the kept discounts. This drops PricePromotionDiscount and
        ' replaces the FoodTotalPrice-based price set just above, so the two updates must run in
        ' this order.
        If calPricePromo = False Then
            ' OrderDetailFront's OrderDetailID is the key that OrderDetailPriceCalculateTemp
            ' stores as OrderID. Only rows with ProductSetType >= 0 are selected here.
            strSQL = "Select OrderDetailID From OrderDetailFront Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND ProductSetType >= 0 "
            If strOrderID <> "" Then
                strSQL &= " AND OrderDetailID IN (" & strOrderID & ") "
            End If
            Dim dtOrder As DataTable = dbUtil.List(strSQL, objcnn)
            ' Reuses calallow as an ID list. For example, rows 3 and 7 build "3, 7, ", and cutting
            ' the last two characters leaves "3, 7".
            calallow = ""
            For i As Integer = 0 To dtOrder.Rows.Count - 1
                calallow &= dtOrder.Rows(i).Item("OrderDetailID") & ", "
            Next
            ' If no OrderDetailFront rows match, the second update is skipped and the prices from
            ' the first update remain.
            If calallow <> "" Then
                calallow = Mid(calallow, 1, Len(calallow) - 2)
                strSQL = "Update OrderDetailPriceCalculateTemp Set CalculatePrice = FoodRetailPrice " & strDiscont & " Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND  OrderID In (" & calallow & ") "
                dbUtil.sqlExecute(strSQL, objcnn)
            End If
        End If
    End Function

    ''' <summary>
    ''' Passes an empty order list so the snapshot covers every row of the transaction.
    ''' </summary>
    Public Shared Function SaveAllDiscountAllowForThisDiscount(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal saveForDiscountType As DiscountType) As Integer
        Return SaveAllDiscountAllowForThisDiscount(dbUtil, objcnn, transID, transComID, "", saveForDiscountType)
    End Function

    ''' <summary>
    ''' Copies the current DiscountAllow into the snapshot column for the given stage, and also
    ''' resets DiscountAllowSameLV to DiscountAllow. Any type without its own column falls back to
    ''' the voucher column. RestoreCalculatePriceForCalculateDiscount later copies these snapshots
    ''' back.
    ''' </summary>
    Public Shared Function SaveAllDiscountAllowForThisDiscount(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal strOrderID As String, ByVal saveForDiscountType As DiscountType) As Integer
        Dim fieldName$
        Select Case saveForDiscountType
            Case DiscountType.Voucher
                fieldName = "DiscountAllowBeforeVoucher"
            Case DiscountType.Member
                fieldName = "DiscountAllowBeforeMember"
            Case DiscountType.Staff
                fieldName = "DiscountAllowBeforeStaff"
            Case DiscountType.Coupon
                fieldName = "DiscountAllowBeforeCoupon"
            Case DiscountType.Other
                fieldName = "DiscountAllowBeforeOther"
            Case Else
                fieldName = "DiscountAllowBeforeVoucher"
        End Select

        Dim strSQL As String = "Update OrderDetailPriceCalculateTemp Set " & fieldName & " = DiscountAllow,  DiscountAllowSameLV = DiscountAllow Where TransactionID = " & transID & " AND ComputerID = " & transComID
        If strOrderID <> "" Then
            strSQL &= " AND OrderID IN (" & strOrderID & ") "
        End If
        Return dbUtil.sqlExecute(strSQL, objcnn)
    End Function

    ''' <summary>
    ''' Passes an empty order list so every row of the transaction is saved.
    ''' </summary>
    Public Shared Function SaveAllDiscountAllowSameLVForThisDiscount(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal saveForDiscountType As DiscountType) As Integer
        Return SaveAllDiscountAllowSameLVForThisDiscount(dbUtil, objcnn, transID, transComID, "", saveForDiscountType)
    End Function

    ''' <summary>
    ''' Only the Voucher and Coupon stages have a same-level snapshot column. For any other type the
    ''' method exits before touching the database and returns the Integer default of 0.
    ''' </summary>
    Public Shared Function SaveAllDiscountAllowSameLVForThisDiscount(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal strOrderID As String, ByVal saveForDiscountType As DiscountType) As Integer
        Dim fieldName$
        Select Case saveForDiscountType
            Case DiscountType.Voucher
                fieldName = "DiscountAllowSameLVAtVoucher"
            Case DiscountType.Coupon
                fieldName = "DiscountAllowSameLVAtCoupon"
            Case Else
                Exit Function
        End Select

        ' Copies the live DiscountAllowSameLV flag into the stage's column. The optional OrderID
        ' filter works as in the other snapshot methods.
        Dim strSQL As String = "Update OrderDetailPriceCalculateTemp Set " & fieldName & " = DiscountAllowSameLV Where TransactionID = " & transID & " AND ComputerID = " & transComID
        If strOrderID <> "" Then
            strSQL &= " AND OrderID IN (" & strOrderID & ") "
        End If
        Return dbUtil.sqlExecute(strSQL, objcnn)
    End Function

    ''' <summary>
    ''' Writes the transaction-level discount settings in one UPDATE on OrderTransactionFront: other
    ''' amount and percent, plus the member and staff IDs with their price groups. Each value is
    ''' concatenated unquoted, as numeric SQL.
    ''' </summary>
    Public Shared Function SaveAllDiscountThisTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal memberID As Integer, ByVal memberPriceGroupID As Integer, ByVal staffID As Integer, ByVal staffPriceGroupID As Integer, ByVal percentDiscount As Decimal, ByVal amountDiscount As Decimal) As Integer
        Dim strSQL As String = "Update OrderTransactionFront Set OtherAmountDiscount = " & amountDiscount & ", OtherPercentDiscount = " & percentDiscount & "  ,MemberDiscountID = " & memberID & ", StaffDiscountID = " & staffID & "  ,MemberPriceGroupID = " & memberPriceGroupID & ", StaffPriceGroupID = " & staffPriceGroupID & " Where TransactionID = " & transID & " AND ComputerID = " & transComID
        Return dbUtil.sqlExecute(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' Delegates with TypeID 5, the same TypeID that StringForVoucherInPayByVoucherFront writes
    ''' into every voucher tuple.
    ''' </summary>
    Public Shared Function DeleteVoucherInPayByVoucherFront(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Integer
        Return DeleteDataInPayByVoucherFront(dbUtil, objCnn, transID, transComID, 5)
    End Function

    ''' <summary>
    ''' Delegates with TypeID 4.
    ''' </summary>
    Public Shared Function DeleteCouponInPayByVoucherFront(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Integer
        Return DeleteDataInPayByVoucherFront(dbUtil, objCnn, transID, transComID, 4)
    End Function

    ''' <summary>
    ''' Delegates with TypeID 2.
    ''' </summary>
    Public Shared Function DeleteCouponPricePromotionInPayByVoucherFront(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Integer
        Return DeleteDataInPayByVoucherFront(dbUtil, objCnn, transID, transComID, 2)
    End Function

    Public Shared Function DeleteAllDataInPayByVoucherFront(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As Integer
        ' A typeID of 0 disables the TypeID filter, so every PayByVoucherFront row of the
        ' transaction is removed.
        Return DeleteDataInPayByVoucherFront(dbUtil, objCnn, transID, transComID, 0)
    End Function

    ''' <summary>
    ''' Runs a SELECT with the same filters first, and issues the DELETE only when at least one
    ''' matching row exists.
    ''' </summary>
    Private Shared Function DeleteDataInPayByVoucherFront(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal typeID As Integer) As Integer
        Dim strSQL$ = "Select VoucherID, VoucherTypeID From PayByVoucherFront Where TransactionID = " & transID & " AND ComputerID = " & transComID
        If typeID <> 0 Then
            strSQL &= " AND TypeID = " & typeID
        End If
        Dim dt As DataTable = dbUtil.List(strSQL, objCnn)
        If dt.Rows.Count > 0 Then
            strSQL = "Delete From PayByVoucherFront Where TransactionID = " & transID & " AND ComputerID = " & transComID
            If typeID <> 0 Then
                strSQL &= " AND TypeID = " & typeID
            End If
            dbUtil.sqlExecute(strSQL, objCnn)
        End If
    End Function

    ''' <summary>
    ''' Removes the transaction's voucher rows whose ReferenceNo is in the array, inside the
    ''' caller's MySqlTransaction. Each value is escaped with ReplaceSuitableStringForSQL and
    ''' quoted; for example, {"A1", "B2"} becomes IN ('A1', 'B2'). An empty array builds no
    ''' statement and returns 0.
    ''' </summary>
    Public Shared Function DeletePayByVoucherFrontFromReferenceNo(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal transID As Integer, ByVal transComID As Integer, ByVal referenceNo() As String) As Integer
        Dim strRef As String = ""
        Dim i As Integer
        Dim strSQL As String
        For i = 0 To referenceNo.Length - 1
            strRef &= "'" & ReplaceSuitableStringForSQL(referenceNo(i)) & "', "
        Next
        If strRef <> "" Then
            strSQL = "Delete From PayByVoucherFront Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND ReferenceNo IN (" & Mid(strRef, 1, Len(strRef) - 2) & ") "
            Return dbUtil.sqlExecute(strSQL, objCnn, objTrans)
        End If
    End Function

    ''' <summary>
    ''' Inserts one coupon row by building its tuple and handing it to the group insert. The same
    ''' dtPayByVoucherField is used for both, so the optional columns line up.
    ''' </summary>
    Public Shared Function InsertCouponInPayByVoucherFront(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal dtPayByVoucherField As DataTable, ByVal couponTypeID As Integer, ByVal couponID As Integer, ByVal couponComID As Integer, ByVal couponPriceGroupID As Integer, ByVal useAmount As Decimal, ByVal couponNo As String, ByVal isReuse As Integer, ByVal referenceNo As String, ByVal referenceFromPTTCard As Integer, ByVal authoStaffID As Integer, ByVal authoReason As String, ByVal transID As Integer, ByVal transComID As Integer, ByVal discountType As Integer) As Integer
        Dim strValue As String = StringForCouponInPayByVoucherFront(dtPayByVoucherField, couponTypeID, couponID, couponComID, couponPriceGroupID, useAmount, couponNo, isReuse, referenceNo, referenceFromPTTCard, authoStaffID, authoReason, transID, transComID, discountType)
        Return InsertGroupOfCouponInPayByVoucherFront(dbUtil, objCnn, dtPayByVoucherField, strValue)
    End Function

    ''' <summary>
    ''' groupOfCoupon must hold one or more tuples from StringForCouponInPayByVoucherFront,
    ''' comma-separated when there are several, built against this same dtPayByVoucherField. The
    ''' optional AuthorizeStaffID/AuthorizeReason and ReferenceFromPTTCard columns are listed just
    ''' before TypeID, matching where the builder places their values.
    ''' </summary>
    Public Shared Function InsertGroupOfCouponInPayByVoucherFront(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal dtPayByVoucherField As DataTable, ByVal groupOfCoupon As String) As Integer
        Dim fieldName$ = ""
        If HasFieldInDataTable(dtPayByVoucherField, "AuthorizeStaffID") Then
            fieldName &= "AuthorizeStaffID, AuthorizeReason, "
        End If
        If HasFieldInDataTable(dtPayByVoucherField, "ReferenceFromPTTCard") Then
            fieldName &= "ReferenceFromPTTCard, "
        End If
        Dim strSQL As String = "Insert Into PayByVoucherFront (TransactionID, ComputerID, VoucherID, VoucherTypeID,  VoucherComputerID, CouponVoucherNo, ReuseCoupon, ReferenceNo, UsedAmount, PriceGroupID, " & fieldName & "TypeID) Values" & groupOfCoupon
        dbUtil.sqlExecute(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' Emits values in the exact column order of InsertGroupOfCouponInPayByVoucherFront, with
    ''' discountType last as TypeID. Text values are escaped and quoted, and numbers are
    ''' concatenated unquoted. Optional values appear only when the field table lists their column.
    ''' </summary>
    Public Shared Function StringForCouponInPayByVoucherFront(ByVal dtPayByVoucherField As DataTable, ByVal couponTypeID As Integer, ByVal couponID As Integer, ByVal couponComID As Integer, ByVal couponPriceGroupID As Integer, ByVal useAmount As Decimal, ByVal couponNo As String, ByVal isReuse As Integer, ByVal referenceNo As String, ByVal referenceFromPTTCard As Integer, ByVal authoStaffID As Integer, ByVal authoReason As String, ByVal transID As Integer, ByVal transComID As Integer, ByVal discountType As Integer) As String
        Dim fieldName$ = ""
        If HasFieldInDataTable(dtPayByVoucherField, "AuthorizeStaffID") Then
            fieldName &= authoStaffID & ", '" & ReplaceSuitableStringForSQL(authoReason) & "', "
        End If
        If HasFieldInDataTable(dtPayByVoucherField, "ReferenceFromPTTCard") Then
            fieldName &= referenceFromPTTCard & ", "
        End If
        Return "( " & transID & ", " & transComID & ", " & couponID & ", " & couponTypeID & ", " & couponComID & ", '" & ReplaceSuitableStringForSQL(couponNo) & "', " & isReuse & ", '" & ReplaceSuitableStringForSQL(referenceNo) & "', " & useAmount & ", " & couponPriceGroupID & ", " & fieldName & discountType & ")"
    End Function

    ''' <summary>
    ''' Inserts one voucher row by building its tuple and passing it to the group insert, using the
    ''' same field table for both.
    ''' </summary>
    Public Shared Function InsertVoucherInPayByVoucherFront(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal dtPayByVoucherField As DataTable, ByVal voucherID As Integer, ByVal voucherTypeID As Integer, ByVal voucherComID As Integer, ByVal voucherAmount As Decimal, ByVal useAmount As Decimal, ByVal voucherPriceGroupID As Integer, ByVal isSale As Boolean, ByVal voucherNo As String, ByVal isReuse As Integer, ByVal referenceNo As String, ByVal referenceFromPTTCard As Integer, ByVal authoStaffID As Integer, ByVal authoReason As String, ByVal transID As Integer, ByVal transComID As Integer) As Integer
        Dim strVoucher As String = StringForVoucherInPayByVoucherFront(dtPayByVoucherField, voucherID, voucherTypeID, voucherComID, voucherAmount, useAmount, voucherPriceGroupID, isSale, voucherNo, isReuse, referenceNo, referenceFromPTTCard, authoStaffID, authoReason, transID, transComID)
        Return InsertGroupOfVoucherInPayByVoucherFront(dbUtil, objCnn, dtPayByVoucherField, strVoucher)
    End Function

    ''' <summary>
    ''' Unlike the coupon insert, this column list adds OriginalAmount and IsSale. Tuples must
    ''' therefore come from StringForVoucherInPayByVoucherFront, and a coupon tuple would not fit.
    ''' </summary>
    Public Shared Function InsertGroupOfVoucherInPayByVoucherFront(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal dtPayByVoucherField As DataTable, ByVal groupOfVoucher As String) As Integer
        Dim fieldName$ = ""
        If HasFieldInDataTable(dtPayByVoucherField, "AuthorizeStaffID") Then
            fieldName &= "AuthorizeStaffID, AuthorizeReason, "
        End If
        If HasFieldInDataTable(dtPayByVoucherField, "ReferenceFromPTTCard") Then
            fieldName &= "ReferenceFromPTTCard, "
        End If
        Dim strSQL As String = "Insert Into PayByVoucherFront(TransactionID, ComputerID, VoucherID, VoucherTypeID, VoucherComputerID,  CouponVoucherNo, ReuseCoupon, ReferenceNo, OriginalAmount, UsedAmount, PriceGroupID, " & fieldName & " IsSale, TypeID) Values" & groupOfVoucher
        dbUtil.sqlExecute(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' Produces values in the order of InsertGroupOfVoucherInPayByVoucherFront, with voucherAmount
    ''' as OriginalAmount and useAmount as UsedAmount. The optional values sit before IsSale.
    ''' </summary>
    Public Shared Function StringForVoucherInPayByVoucherFront(ByVal dtPayByVoucherField As DataTable, ByVal voucherID As Integer, ByVal voucherTypeID As Integer, ByVal voucherComID As Integer, ByVal voucherAmount As Decimal, ByVal useAmount As Decimal, ByVal voucherPriceGroupID As Integer, ByVal isSale As Boolean, ByVal voucherNo As String, ByVal isReuse As Integer, ByVal referenceNo As String, ByVal referenceFromPTTCard As Integer, ByVal authoStaffID As Integer, ByVal authoReason As String, ByVal transID As Integer, ByVal transComID As Integer) As String
        Dim strVoucher$
        Dim fieldName$ = ""
        If HasFieldInDataTable(dtPayByVoucherField, "AuthorizeStaffID") Then
            fieldName &= authoStaffID & ", '" & ReplaceSuitableStringForSQL(authoReason) & "', "
        End If
        If HasFieldInDataTable(dtPayByVoucherField, "ReferenceFromPTTCard") Then
            fieldName &= referenceFromPTTCard & ", "
        End If
        strVoucher = "(" & transID & "," & transComID & ", " & voucherID & ", " & voucherTypeID & ", " & voucherComID & ", '" & ReplaceSuitableStringForSQL(voucherNo) & "', " & isReuse & ", '" & ReplaceSuitableStringForSQL(referenceNo) & "', " & voucherAmount & ", " & useAmount & ", " & voucherPriceGroupID & ", " & fieldName
        ' Closes the tuple with IsSale as 0 or 1 and a fixed TypeID of 5. That is the TypeID that
        ' DeleteVoucherInPayByVoucherFront removes.
        If isSale = False Then
            strVoucher &= "0, 5 )"
        Else
            strVoucher &= "1, 5 )"
        End If
        Return strVoucher
    End Function

    ''' <summary>
    ''' Joins each temp price row to its OrderDetailFront row, matching OrderID to OrderDetailID,
    ''' and keeps only order statuses 1, 5, 2 and 7. The result adds promotion and set-type columns
    ''' and is sorted by OrderID. An empty groupOfOrderID returns all of the transaction's rows.
    ''' </summary>
    Public Shared Function GetOrderDetailPriceCalculateTempDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal groupOfOrderID As String) As DataTable
        Dim strWhere1 As String
        Dim strOrderStatus As String = CStr(1) & ", " & CStr(5) & ", " & CStr(2) & ", " & CStr(7)
        If groupOfOrderID = "" Then
            strWhere1 = " "
        Else
            strWhere1 = " AND odp.OrderID IN (" & groupOfOrderID & ") "
        End If
        Dim strSQL$ = "Select odp.*, od.PromotionNPriceID, od.PromotionPriceID, od.ProductSetType, od.OrderStatusID From OrderDetailPriceCalculateTemp odp, OrderDetailFront od Where odp.TransactionID = " & transID & " AND odp.ComputerID = " & transComID & " AND  odp.TransactionID = od.TransactionID AND odp.ComputerID = od.ComputerID AND  odp.OrderID = od.OrderDetailID AND od.OrderStatusID IN (" & strOrderStatus & ") " & strWhere1 & "Order by odp.OrderID "
        Return dbUtil.List(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' Returns every per-item other-discount row held for the transaction, with no order filter.
    ''' </summary>
    Public Shared Function GetEachOtherDiscountDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As DataTable
        Dim strSQL As String = "Select * From OrderDetailPriceOtherDiscountTemp Where  TransactionID = " & transID & " AND ComputerID = " & transComID
        Return dbUtil.List(strSQL, objCnn)
    End Function

    ''' <summary>
    ''' Overwrites OtherAmountDiscount on the transaction header outside any explicit transaction.
    ''' </summary>
    Public Shared Function UpdateOtherAmountDiscount(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal otherAmount As Decimal, ByVal transID As Integer, ByVal transComID As Integer) As Integer
        Dim strSQL As String = " Update OrderTransactionFront  Set OtherAmountDiscount =  " & otherAmount & " Where TransactionID = " & transID & " AND ComputerID = " & transComID
        Return dbUtil.sqlExecute(strSQL, objCnn)
    End Function

    Public Shared Function UpdateOtherMoneyAmountDiscount(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, ByVal amount As Decimal, ByVal transID As Integer, ByVal transComID As Integer) As Integer
        Dim strSQL As String = " Update OrderTransactionFront  Set OtherAmountDiscount =  " & amount & " Where TransactionID = " & transID & " AND ComputerID = " & transComID
        Return dbUtil.sqlExecute(strSQL, objcnn)
    End Function

    ''' <summary>
    ''' Issues the same UPDATE through the caller's MySqlTransaction, so it commits or rolls back
    ''' with the caller's other statements.
    ''' </summary>
    Public Shared Function UpdateOtherMoneyAmountDiscount(ByVal dbUtil As CDBUtil, ByVal objcnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal amount As Decimal, ByVal transID As Integer, ByVal transComID As Integer) As Integer
        Dim strSQL As String = " Update OrderTransactionFront  Set OtherAmountDiscount =  " & amount & " Where TransactionID = " & transID & " AND ComputerID = " & transComID
        Return dbUtil.sqlExecute(strSQL, objcnn, objTrans)
    End Function
End Class
