Imports MySql.Data.MySqlClient
Imports pRoMiSeUtil.pRoMiSeUtil
Imports POSMySQL.POSControl

''' <summary>
''' Each shared function builds one SQL string by concatenation and hands it to dbUtil, using List
''' for reads and sqlExecute for writes. Writes run on the caller's connection and transaction, and
''' each returns sqlExecute's result unchanged. Date arguments are spliced in without quotes, so
''' callers must pass text that is already a valid SQL value or expression. Text arguments are
''' passed through ReplaceSuitableStringForSQL and wrapped in single quotes.
''' </summary>
Friend Class PromoPackageSQL

    ''' <summary>
    ''' Returns the member's packages whose FromDate..ToDate range contains saleDate, with both ends
    ''' inclusive. It has no Deleted filter, so unlike ListAllPromotionPackageDataFromMemberID it
    ''' also returns rows marked deleted.
    ''' </summary>
    Public Shared Function GetPromotionPackageDataFromMemberID(ByVal dbUtil As CDBUtil, _
                                                               ByVal objCnn As MySqlConnection, _
                                                               ByVal memberID As Integer, _
                                                               ByVal saleDate As String) As DataTable
        Dim sSQL As String
        ' saleDate is inserted exactly as given, for example a quoted date literal. The same text
        ' is compared against both FromDate and ToDate.
        sSQL = "Select * From MemberPromotionPackage " & _
                    "Where MemberID = " & memberID & " AND FromDate <= " & saleDate & _
                    " AND ToDate >= " & saleDate & " Order By FromDate, ToDate, PackageID "

        Return dbUtil.List(sSQL, objCnn)
    End Function

    ''' <summary>
    ''' Lists the used or unused voucher slots of one member package, joined to VoucherDetail for
    ''' the voucher's name, header and type.
    ''' </summary>
    Public Shared Function ListPackageDetail(ByVal dbUtil As CDBUtil, _
                                             ByVal objCnn As MySqlConnection, _
                                             ByVal packageID As String) As DataTable
        Dim sSQL As String
        ' This is an inner join, so a detail row whose VoucherTypeID has no VoucherDetail row is
        ' left out of the result.
        sSQL = "Select pd.*, vd.VoucherTypeName, vd.VoucherHeader, vd.TypeID From MemberPromotionPackageDetail pd, VoucherDetail vd " & _
                    "Where pd.PackageID = '" & ReplaceSuitableStringForSQL(packageID) & "' AND pd.VoucherTypeID = vd.VoucherTypeID " & _
                    "Order By DetailID "

        Return dbUtil.List(sSQL, objCnn)
    End Function

    ''' <summary>
    ''' Finds the active, non-deleted package settings that are assigned to a member group and valid
    ''' on saleDate. The components of those settings are returned through the ByRef
    ''' dtPromoPackageComponent argument.
    ''' </summary>
    Public Shared Function ListMemberPackageSettingForThisMemberGroup(ByVal dbUtil As CDBUtil, _
                                                                      ByVal objCnn As MySqlConnection, _
                                                                      ByVal memberGroupID As Integer, _
                                                                      ByVal saleDate As String, _
                                                                      ByRef dtPromoPackageComponent As DataTable) As DataTable
        Dim dtPromoPackage As DataTable
        Dim sSQL As String

        ' A NULL FromDate or ToDate counts as an open end. A setting with both NULL is therefore
        ' valid on every date.
        sSQL = "Select ms.* From MemberPromotionPackageSetting ms, MemberPromotionPackageMemberGroupSetting mg " & _
                    "Where ms.PromotionPackageID = mg.PromotionPackageID AND mg.MemberGroupID = " & memberGroupID & _
                    " AND  ms.Deleted = 0 AND ms.Activated = 1 AND (ms.FromDate <= " & saleDate & " OR ms.FromDate IS NULL) " & _
                    "AND  (ms.ToDate >= " & saleDate & " OR ms.ToDate IS NULL) Order By PromotionPackageID "
        dtPromoPackage = dbUtil.List(sSQL, objCnn)

        '=== Select Package Setting ===
        If dtPromoPackage.Rows.Count = 0 Then
            ' When no setting matches, the component query is skipped. The ByRef table is replaced
            ' with an empty DataTable that has no columns, so callers must not expect the
            ' component columns in this case.
            dtPromoPackageComponent = New DataTable
            Return dtPromoPackage
        End If
        '=============================

        '=== Select Package Component ===
        sSQL = "Select mc.*, vd.VoucherTypeName, vd.VoucherHeader, vd.TypeID From MemberPromotionPackageSetting ms, " & _
                    "MemberPromotionPackageMemberGroupSetting mg, MemberPromotionPackageComponentSetting mc, " & _
                    "VoucherDetail vd Where ms.PromotionPackageID = mg.PromotionPackageID AND mg.MemberGroupID = " & memberGroupID & _
                    " AND  ms.Deleted = 0 AND ms.Activated = 1 AND (ms.FromDate <= " & saleDate & " OR ms.FromDate IS NULL) " & _
                    "AND  (ms.ToDate >= " & saleDate & " OR ms.ToDate IS NULL) AND ms.PromotionPackageID = mc.PromotionPackageID AND " & _
                    " mc.VoucherTypeID = vd.VoucherTypeID AND vd.Deleted = 0 AND vd.Activated = 1 " & _
                    "Order By PromotionPackageID, VoucherTypeID "
        ' This repeats the setting filters of the first query, so components belong only to the
        ' settings returned above. It also requires the voucher type to be active and not deleted,
        ' so a returned setting can end up with no component rows. Both tables are ordered by
        ' PromotionPackageID, so they can be walked side by side.
        dtPromoPackageComponent = dbUtil.List(sSQL, objCnn)
        '================================

        Return dtPromoPackage
    End Function

    ''' <summary>
    ''' Loads a member's non-deleted packages valid on saleDate, together with their components and
    ''' their detail rows. All three result sets come from the same member, date and Deleted
    ''' filters. The two child tables are returned through ByRef arguments.
    ''' </summary>
    Public Shared Function ListAllPromotionPackageDataFromMemberID(ByVal dbUtil As CDBUtil, _
                                                                   ByVal objCnn As MySqlConnection, _
                                                                   ByVal memberID As Integer, _
                                                                   ByVal saleDate As String, _
                                                                   ByRef dtPromoPackageComponent As DataTable, _
                                                                   ByRef dtPromoPackageDetail As DataTable) As DataTable
        Dim dtPromoPackage As DataTable
        Dim sSQL As String

        ' Rows sort by AlreadyUseAll ascending first, so packages with a lower AlreadyUseAll value
        ' come before the others. Within that, the earliest FromDate comes first.
        sSQL = "Select * From MemberPromotionPackage " & _
                    "Where MemberID = " & memberID & " AND FromDate <= " & saleDate & _
                    " AND ToDate >= " & saleDate & " AND Deleted = 0 Order By AlreadyUseAll, FromDate, ToDate, PackageID "
        dtPromoPackage = dbUtil.List(sSQL, objCnn)

        '=== Select Package Component ===
        If dtPromoPackage.Rows.Count = 0 Then
            ' When the member has no valid package, both ByRef tables become empty column-less
            ' DataTables and no further queries run.
            dtPromoPackageComponent = New DataTable
            dtPromoPackageDetail = New DataTable
            Return dtPromoPackage
        End If
        '=============================

        '=== Select Package Component ===
        sSQL = "Select pc.*, vd.VoucherTypeName, vd.VoucherHeader, vd.TypeID " & _
                    " From MemberPromotionPackage pp, MemberPromotionPackageComponent pc, VoucherDetail vd " & _
                    "Where pp.MemberID = " & memberID & " AND pp.FromDate <= " & saleDate & _
                    " AND pp.ToDate >= " & saleDate & " AND pp.Deleted = 0 AND " & _
                    " pp.PackageID = pc.PackageID AND pc.VoucherTypeID = vd.VoucherTypeID " & _
                    "Order By pc.PackageID, pc.VoucherTypeID "
        ' Components are read by joining back through MemberPromotionPackage with the header
        ' filters rather than by a list of IDs. Sorting by PackageID matches them to the header
        ' rows. Unlike the group-setting query, this join does not check VoucherDetail's Deleted
        ' or Activated flags.
        dtPromoPackageComponent = dbUtil.List(sSQL, objCnn)
        '================================

        '=== Select Package Detail ===
        sSQL = "Select pd.*, vd.VoucherTypeName, vd.VoucherHeader, vd.TypeID From MemberPromotionPackage pp, " & _
                    "MemberPromotionPackageDetail pd, VoucherDetail vd " & _
                    "Where pp.MemberID = " & memberID & " AND pp.FromDate <= " & saleDate & _
                    " AND pp.ToDate >= " & saleDate & " AND pp.Deleted = 0 AND " & _
                    " pp.PackageID = pd.PackageID AND pd.VoucherTypeID = vd.VoucherTypeID " & _
                    "Order By pd.PackageID, pd.PackageStatus, pd.DetailID "
        ' Detail rows are sorted by PackageID, then PackageStatus, then DetailID. Rows with the
        ' same status within a package are therefore grouped together.
        dtPromoPackageDetail = dbUtil.List(sSQL, objCnn)
        '================================

        Return dtPromoPackage
    End Function

    ''' <summary>
    ''' Sets AlreadyUseAll on one member package and stamps the update shop and date. It also resets
    ''' AlreadyExportToHQ to 0, marking the row as not yet exported.
    ''' </summary>
    Public Shared Function UpdateAlreadyUseAllInPackage(ByVal dbUtil As CDBUtil, _
                                                        ByVal objCnn As MySqlConnection, _
                                                        ByVal objTrans As MySqlTransaction, _
                                                        ByVal packageID As String, _
                                                        ByVal alreadyUseAll As Integer, _
                                                        ByVal updateShopID As Integer, _
                                                        ByVal updateDate As String) As Integer
        Dim sSQL As String
        sSQL = "Update MemberPromotionPackage Set AlreadyUseAll = " & alreadyUseAll & _
                    ", UpdateDate = " & updateDate & ", UpdateShopID = " & updateShopID & ", AlreadyExportToHQ = 0 " & _
                    "Where PackageID = '" & ReplaceSuitableStringForSQL(packageID) & "' "

        Return dbUtil.sqlExecute(sSQL, objCnn, objTrans)
    End Function

    ''' <summary>
    ''' This overload applies the same update to a list of packages in a single statement by using
    ''' an IN clause.
    ''' </summary>
    Public Shared Function UpdateAlreadyUseAllInPackage(ByVal dbUtil As CDBUtil, _
                                                        ByVal objCnn As MySqlConnection, _
                                                        ByVal objTrans As MySqlTransaction, _
                                                        ByVal packageID() As String, _
                                                        ByVal alreadyUseAll As Integer, _
                                                        ByVal updateShopID As Integer, _
                                                        ByVal updateDate As String) As Integer
        Dim sSQL As String
        Dim i As Integer
        Dim sItemCode As String

        ' The quoted IDs are joined with a trailing ", " that is cut off afterwards. For example,
        ' {"P1","P2"} builds "'P1', 'P2', " (12 characters), and Mid keeps the first 10, which
        ' gives "'P1', 'P2'".
        sItemCode = ""
        For i = 0 To packageID.Length - 1
            sItemCode &= "'" & ReplaceSuitableStringForSQL(packageID(i)) & "', "
        Next

        ' With an empty array, sItemCode stays "" and Mid receives a length of -2, which raises an
        ' error before any SQL runs. Callers must therefore pass at least one ID.
        sSQL = "Update MemberPromotionPackage Set AlreadyUseAll = " & alreadyUseAll & _
                    ", UpdateDate = " & updateDate & ", UpdateShopID = " & updateShopID & ", AlreadyExportToHQ = 0 " & _
                    "Where PackageID IN (" & Mid(sItemCode, 1, Len(sItemCode) - 2) & ") "

        Return dbUtil.sqlExecute(sSQL, objCnn, objTrans)
    End Function

    ''' <summary>
    ''' Inserts a member package header. Deleted, AlreadyUseAll and AlreadyExportToHQ all start at
    ''' 0, and the components and detail rows are added by the separate Add functions below.
    ''' </summary>
    Public Shared Function AddNewPromotionPackage(ByVal dbUtil As CDBUtil, _
                                                  ByVal objCnn As MySqlConnection, _
                                                  ByVal objTrans As MySqlTransaction, _
                                                  ByVal packageID As String, _
                                                  ByVal memberID As Integer, _
                                                  ByVal promoPackageID As Integer, _
                                                  ByVal isBirthDay As Integer, _
                                                  ByVal forBirthDayYear As Integer, _
                                                  ByVal fromDate As String, _
                                                  ByVal toDate As String, _
                                                  ByVal displayName As String, _
                                                  ByVal remark As String, _
                                                  ByVal insertDate As String, _
                                                  ByVal insertShopID As Integer) As Integer
        Dim sSQL As String
        
        ' insertDate and insertShopID fill both the Insert and the Update columns, so a new row
        ' starts with matching insert and update stamps. fromDate, toDate and insertDate are
        ' spliced in raw.
        sSQL = "INSERT INTO MemberPromotionPackage(PackageID, MemberID, PromotionPackageID, IsMemberBirthDay, " & _
                    "ForBirthDayYear, FromDate, ToDate, PackageDisplayName, Remark, Deleted, InsertDate, " & _
                    "InsertShopID, UpdateDate, UpdateShopID, AlreadyUseAll, AlreadyExportToHQ) " & _
                    "VALUES('" & ReplaceSuitableStringForSQL(packageID) & "', " & memberID & _
                    ", " & promoPackageID & ", " & isBirthDay & ", " & forBirthDayYear & _
                    ", " & fromDate & ", " & toDate & ", '" & ReplaceSuitableStringForSQL(displayName) & _
                    "', '" & ReplaceSuitableStringForSQL(remark) & _
                    "', 0, " & insertDate & ", " & insertShopID & _
                    ", " & insertDate & ", " & insertShopID & ", 0, 0) "

        Return dbUtil.sqlExecute(sSQL, objCnn, objTrans)
    End Function

    ''' <summary>
    ''' Inserts one detail slot of a package, keyed by PackageID and DetailID, with
    ''' AlreadyExportToHQ set to 0.
    ''' </summary>
    Public Shared Function AddNewPromotionPackageDetail(ByVal dbUtil As CDBUtil, _
                                                        ByVal objCnn As MySqlConnection, _
                                                        ByVal objTrans As MySqlTransaction, _
                                                        ByVal packageID As String, _
                                                        ByVal detailID As Integer, _
                                                        ByVal voucherTypeID As Integer, _
                                                        ByVal voucherID As Integer, _
                                                        ByVal priceGroupID As Integer, _
                                                        ByVal transID As Integer, _
                                                        ByVal transComID As Integer, _
                                                        ByVal packageStatus As Integer, _
                                                        ByVal useDateTime As String, _
                                                        ByVal useShopID As Integer, _
                                                        ByVal useShopName As String, _
                                                        ByVal updateDate As String) As Integer
        Dim sSQL As String
        ' The values are not in parameter order. transID goes to TransactionID, transComID goes to
        ' ComputerID, and packageStatus is written after UseShopName. Keep the column list and the
        ' VALUES list aligned when editing.
        sSQL = "INSERT INTO MemberPromotionPackageDetail(PackageID, DetailID, VoucherTypeID, " & _
                    "VoucherID, PriceGroupID, TransactionID, ComputerID, UseDateTime, " & _
                    "UseShopID, UseShopName, PackageStatus, UpdateDate, AlreadyExportToHQ) " & _
                    "VALUES ('" & ReplaceSuitableStringForSQL(packageID) & "', " & detailID & _
                    ", " & voucherTypeID & ", " & voucherID & ", " & priceGroupID & _
                    ", " & transID & ", " & transComID & ", " & useDateTime & _
                    ", " & useShopID & ", '" & ReplaceSuitableStringForSQL(useShopName) & "', " & _
                    packageStatus & ", " & updateDate & ", 0) "

        Return dbUtil.sqlExecute(sSQL, objCnn, objTrans)
    End Function

    ''' <summary>
    ''' Records the use of one detail slot, found by PackageID and DetailID. The voucher, price
    ''' group, transaction, use time, shop and status are all overwritten. VoucherTypeID is left
    ''' unchanged.
    ''' </summary>
    Public Shared Function UpdatePromotionPackageDetail(ByVal dbUtil As CDBUtil, _
                                                        ByVal objCnn As MySqlConnection, _
                                                        ByVal objTrans As MySqlTransaction, _
                                                        ByVal packageID As String, _
                                                        ByVal packageDetailID As Integer, _
                                                        ByVal transID As Integer, _
                                                        ByVal transComID As Integer, _
                                                        ByVal voucherID As Integer, _
                                                        ByVal priceGroupID As Integer, _
                                                        ByVal packageStatus As Integer, _
                                                        ByVal useDateTime As String, _
                                                        ByVal useShopID As Integer, _
                                                        ByVal useShopName As String, _
                                                        ByVal updateDate As String) As Integer
        Dim sSQL As String
        ' AlreadyExportToHQ is reset to 0 so that the changed slot is marked as not yet exported.
        ' If no row matches the key, nothing is changed.
        sSQL = "Update MemberPromotionPackageDetail Set TransactionID = " & transID & ", " & _
                    "ComputerID = " & transComID & ", UseDateTime = " & useDateTime & ", " & _
                    "VoucherID = " & voucherID & ", PriceGroupID = " & priceGroupID & ", " & _
                    "UseShopID = " & useShopID & ", UseShopName = '" & ReplaceSuitableStringForSQL(useShopName) & "', " & _
                    "PackageStatus = " & packageStatus & ", UpdateDate = " & updateDate & ", AlreadyExportToHQ = 0 " & _
                    "Where PackageID = '" & ReplaceSuitableStringForSQL(packageID) & "' AND DetailID = " & packageDetailID

        Return dbUtil.sqlExecute(sSQL, objCnn, objTrans)
    End Function

    ''' <summary>
    ''' Adds the count of one voucher type within a package. The Update functions below locate this
    ''' row by PackageID together with VoucherTypeID.
    ''' </summary>
    Public Shared Function AddNewPromotionPackageComponent(ByVal dbUtil As CDBUtil, _
                                                           ByVal objCnn As MySqlConnection, _
                                                           ByVal objTrans As MySqlTransaction, _
                                                           ByVal packageID As String, _
                                                           ByVal voucherTypeID As Integer, _
                                                           ByVal noOfVoucher As Integer, _
                                                           ByVal noOfUseVoucher As Integer) As Integer
        Dim sSQL As String
        
        sSQL = "INSERT INTO MemberPromotionPackageComponent(PackageID, VoucherTypeID, NoOfVoucher, NoOfUseVoucher) " & _
                    "VALUES('" & ReplaceSuitableStringForSQL(packageID) & "', " & voucherTypeID & _
                    ", " & noOfVoucher & ", " & noOfUseVoucher & " ) "

        Return dbUtil.sqlExecute(sSQL, objCnn, objTrans)
    End Function

    ''' <summary>
    ''' Overwrites both the total and the used voucher counts with absolute values. Unlike the
    ''' header and detail updates, it does not touch any export flag.
    ''' </summary>
    Public Shared Function UpdatePromotionPackageComponent(ByVal dbUtil As CDBUtil, _
                                                           ByVal objCnn As MySqlConnection, _
                                                           ByVal objTrans As MySqlTransaction, _
                                                           ByVal packageID As String, _
                                                           ByVal voucherTypeID As Integer, _
                                                           ByVal noOfVoucher As Integer, _
                                                           ByVal noOfUseVoucher As Integer) As Integer
        Dim sSQL As String
        sSQL = "Update MemberPromotionPackageComponent Set NoOfVoucher = " & noOfVoucher & _
                    ", NoOfUseVoucher = " & noOfUseVoucher & " Where PackageID = '" & ReplaceSuitableStringForSQL(packageID) & _
                    "' AND VoucherTypeID = " & voucherTypeID

        Return dbUtil.sqlExecute(sSQL, objCnn, objTrans)
    End Function

    ''' <summary>
    ''' Changes the used count relative to its stored value, with the addition done inside the
    ''' database rather than from a value read earlier.
    ''' </summary>
    Public Shared Function UpdateNoOfUseInPromotionPackageComponent(ByVal dbUtil As CDBUtil, _
                                                                    ByVal objCnn As MySqlConnection, _
                                                                    ByVal objTrans As MySqlTransaction, _
                                                                    ByVal packageID As String, _
                                                                    ByVal voucherTypeID As Integer, _
                                                                    ByVal updateUseAmount As Integer) As Integer
        Dim sSQL As String
        ' For example, with NoOfUseVoucher = 2 and updateUseAmount = 1 the row becomes 3, and a
        ' negative amount lowers it instead. No check keeps the result within 0..NoOfVoucher.
        sSQL = "Update MemberPromotionPackageComponent Set NoOfUseVoucher = NoOfUseVoucher + " & updateUseAmount & _
                    " Where PackageID = '" & ReplaceSuitableStringForSQL(packageID) & _
                    "' AND VoucherTypeID = " & voucherTypeID

        Return dbUtil.sqlExecute(sSQL, objCnn, objTrans)
    End Function
End Class
