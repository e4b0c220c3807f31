' Builds, for one member and a sale date, the list of promotion packages the member can use, and
' undoes package voucher use on a transaction. RefreshPromotionPackageForThisMember filters the
' member group's package settings by birthday rules. For each setting it keeps, it reuses the
' member's stored package or makes a new one, then fills that package's voucher components and
' per-voucher detail rows from stored rows and settings. A used voucher is tied to a transaction
' by a pipe-separated reference number, which the reference functions build and parse. The reset
' functions take those references, remove the matching coupons or vouchers from the transaction,
' and undo their package use in one database transaction, sending the packages to HQ afterwards
' when the feature setting is 2.
Imports POSTypeClass
Imports pRoMiSeUtil.pRoMiSeUtil
Imports FrontUtil
Imports FrontCenterObjectLib.FrontObjLib
Imports POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage
Imports POSManagePTTFeature.POSFrontLoyaltyPromotion
Imports System.Windows.Forms
Imports MySql.Data.MySqlClient
Imports System.Data
Imports POSDBSQLFront.POSUtilSQL
Imports POSLinkToOtherSystem.POSLink2OtherSystem
Imports POSRedeemPoint.POSRewardAndRedeemPoint

Module MemberPromotionPackageModule

#Region "Refresh Member Promotion Package Function"

    ''' <summary>
    ''' Returns an empty list when the member is not found, when no setting survives the birthday
    ''' filter, or when the HQ check fails under feature setting 2. Otherwise it returns one package
    ''' per kept setting, in setting order, each with its components and details filled. transDetail
    ''' is taken ByRef but is neither read nor changed here.
    ''' </summary>
    Friend Function RefreshPromotionPackageForThisMember(ByVal clsVariable As ClassGlobalVariable, _
                                                        ByVal memberID As Integer, _
                                                        ByVal saleDate As Date, _
                                                        ByRef transDetail As Data_TransactionDetail) As List(Of MemberPromotionPackage_Data)

        Dim promoPackageList As New List(Of MemberPromotionPackage_Data)

        Dim saleDateString As String = FormatDateForMySQL(saleDate)

        Dim dtMemberDetail As DataTable = POSDBSQLFront.POSMemberStaff.GetMemberDetail(clsVariable.POSDBUtil, clsVariable.POSConn, memberID)
        ' Only the first member row is used below; without one there is no member group to look
        ' up.
        If dtMemberDetail.Rows.Count = 0 Then
            Return promoPackageList
        End If
        Dim memberBirthDay As Date
        If IsDBNull(dtMemberDetail.Rows(0)("MemberBirthDay")) Then
            ' Nothing for a Date is Date.MinValue. The birthday checks below compare against it,
            ' so a member with no birthday gets no birthday packages.
            memberBirthDay = Nothing
        Else
            memberBirthDay = CDate(dtMemberDetail.Rows(0)("MemberBirthDay"))
            ' The birthday is moved into the sale's year, or into the year before or after when it
            ' is more than half a year from the sale, so a day window across the turn of the year
            ' still holds the sale. Example: born 30 Dec, a sale on 2 Jan 2027 gives 30 Dec 2026.
            memberBirthDay = New Date(saleDate.Year, memberBirthDay.Month, Math.Min(memberBirthDay.Day, Date.DaysInMonth(saleDate.Year, memberBirthDay.Month)))
            ' After the day clamp above (29 Feb becomes 28 Feb when the sale year is not a leap
            ' year), a birthday more than six months after the sale moves back a year. With a sale
            ' on 15 Mar 2026, a 20 Nov birthday becomes 20 Nov 2025.
            If memberBirthDay > saleDate.AddMonths(6) Then memberBirthDay = memberBirthDay.AddYears(-1)
            If memberBirthDay < saleDate.AddMonths(-6) Then memberBirthDay = memberBirthDay.AddYears(1)
        End If

        ' Passed empty into the settings query, and used afterwards as the component-setting table
        ' that components are looked up in by PromotionPackageID.
        Dim dtPromoPackageComponentSetting As New DataTable
        Dim dtPromoPackageSetting As DataTable = PromoPackageSQL.ListMemberPackageSettingForThisMemberGroup(clsVariable.POSDBUtil, clsVariable.POSConn _
                                                                                                             , CInt(dtMemberDetail.Rows(0)("MemberGroupID")) _
                                                                                                             , saleDateString _
                                                                                                             , dtPromoPackageComponentSetting)

        Dim birthDayCondition As Object
        Dim result As Boolean
        Dim dayBeforeBD, dayAfterBD As Date
        ' The For bound is fixed when the loop starts, so after rows are removed i can reach the
        ' new Count; the check at the top leaves the loop then. After a removal, i = i - 1 makes
        ' the row that slid into index i get checked next.
        For i As Integer = 0 To dtPromoPackageSetting.Rows.Count - 1
            If i = dtPromoPackageSetting.Rows.Count Then
                Exit For
            End If
            ' ForMemberBirthday 0 keeps the setting for every member, 1 keeps it only when the
            ' birthday rule holds, and any other value drops it.
            birthDayCondition = dtPromoPackageSetting.Rows(i)("ForMemberBirthday")

            If birthDayCondition = 0 Then
                result = True
            ElseIf birthDayCondition = 1 Then
                If memberBirthDay = Nothing Then
                    result = False
                Else
                    ' IsInMonthOfBirthDay 1 compares months only, so a member born in March
                    ' qualifies for every sale made in March.
                    If dtPromoPackageSetting.Rows(i)("IsInMonthOfBirthDay") = 1 Then
                        If saleDate.Month = memberBirthDay.Month Then
                            result = True
                        Else
                            result = False
                        End If
                    Else
                        ' Otherwise the window runs from DayBeforeBirthDay days before to
                        ' DayAfterBirthDay days after the shifted birthday, with both ends
                        ' included. A birthday of 10 Mar with 3 and 5 gives 7 Mar to 15 Mar.
                        dayBeforeBD = memberBirthDay.AddDays(-dtPromoPackageSetting.Rows(i)("DayBeforeBirthDay"))
                        dayAfterBD = memberBirthDay.AddDays(dtPromoPackageSetting.Rows(i)("DayAfterBirthDay"))
                        If saleDate >= dayBeforeBD And saleDate <= dayAfterBD Then
                            result = True
                        Else
                            result = False
                        End If
                    End If
                End If
            Else
                result = False
            End If

            If result = False Then
                dtPromoPackageSetting.Rows.RemoveAt(i)
                dtPromoPackageComponentSetting.AcceptChanges()
                i = i - 1
            End If
        Next
        ' With no setting left, the HQ check and the stored-package load are skipped.
        If dtPromoPackageSetting.Rows.Count = 0 Then
            Return promoPackageList
        End If

        Dim isCanGetDataFromHQ As Boolean
        ' Under feature setting 2 the HQ retrieval runs for this member and shop first. If it
        ' reports failure through isCanGetDataFromHQ, a localized error is shown and no packages
        ' are offered at all.
        If clsUtilData.POSMemberPromotionPackageFeature = 2 Then
            RetrieveMemberPromotionPackageHQSetAtLocal_UseMemberID(clsVariable.POSConn, clsVariable.POSDBUtil, clsUtilData.POSShopID, memberID, clsUtilData.POSCurrentDate, isCanGetDataFromHQ)
            If isCanGetDataFromHQ = False Then
                Dim msg As String = POSLanguageFunction.GetLanguageText(82, 16, "ไม่สามารถตรวจสอบข้อมูลจาก HQ ได้ ")
                MessageDialog(msg, POSLanguageFunction.GetLanguageText(12, 22, "Error"), MessageBoxIcon.Exclamation)
                Return promoPackageList
            End If
        End If


        Dim allMemberPromoPackageComponentFromDB As New DataTable
        Dim allMemberPromoPackageDetailFromDB As New DataTable
        ' The member's stored packages, components and details are loaded once, so the helpers
        ' below filter these tables in memory for each package.
        Dim dtPromoPackageFromDB As DataTable = PromoPackageSQL.ListAllPromotionPackageDataFromMemberID(clsVariable.POSDBUtil, clsVariable.POSConn _
                                                                                                        , memberID, saleDateString _
                                                                                                        , allMemberPromoPackageComponentFromDB, allMemberPromoPackageDetailFromDB)

        Dim promoPackageData As MemberPromotionPackage_Data
        For i As Integer = 0 To dtPromoPackageSetting.Rows.Count - 1
            promoPackageData = AddOrCreatePromotionPackageFromDataTable(clsVariable, dtPromoPackageSetting, i, memberID, memberBirthDay, saleDate, dtPromoPackageFromDB)
            promoPackageList.Add(promoPackageData)

            AddOrCreatePromotionPackageComponentAndDetailFromDataTable(clsVariable, promoPackageData, dtPromoPackageComponentSetting, allMemberPromoPackageComponentFromDB, allMemberPromoPackageDetailFromDB)
        Next

        Return promoPackageList

    End Function

    ''' <summary>
    ''' Returns the member's stored package for the setting at index when dtPromoPackageFromDB holds
    ''' one; otherwise it returns a new package with a fresh GUID and a date range computed from the
    ''' setting. For birthday settings, birthDay must be the shifted birthday from the caller,
    ''' because its year selects the stored row and also names the new package.
    ''' </summary>
    Private Function AddOrCreatePromotionPackageFromDataTable(ByVal clsVariable As ClassGlobalVariable _
                                                        , ByVal dtPromoPackageSetting As DataTable _
                                                        , ByVal index As Integer _
                                                        , ByVal memberID As Integer _
                                                        , ByVal birthDay As Date _
                                                        , ByVal saleDate As Date _
                                                        , ByVal dtPromoPackageFromDB As DataTable) As MemberPromotionPackage_Data


        ' Birthday packages are also keyed by ForBirthDayYear, the year of the birthday they are
        ' for, so a new package is made each year while a yearly one is reused within its year.
        Dim filterCondition As String = "PromotionPackageID = " & dtPromoPackageSetting.Rows(index)("PromotionPackageID") & " AND " & "IsMemberBirthDay = " & dtPromoPackageSetting.Rows(index)("ForMemberBirthday")
        If dtPromoPackageSetting.Rows(index)("ForMemberBirthday") = 1 Then
            filterCondition = filterCondition & " AND ForBirthDayYear = " & birthDay.Year & " "
        End If
        ' When several stored rows match the filter, only the first is used.
        Dim dr() As DataRow = dtPromoPackageFromDB.Select(filterCondition)

        Dim newPackageID As String
        Dim fromDate, toDate As Date
        Dim forBirthDayYear As Integer
        Dim packageDisplayName As String
        Dim promoPackageData As MemberPromotionPackage_Data
        If dr.Length = 0 Then
            newPackageID = CreateNewGUID()
            ' A null setting name is replaced by an empty string in the setting table itself, so
            ' later reads of that row also see the empty string.
            If IsDBNull(dtPromoPackageSetting.Rows(index)("PromotionPackageName")) Then
                dtPromoPackageSetting.Rows(index)("PromotionPackageName") = ""
            End If
            packageDisplayName = dtPromoPackageSetting.Rows(index)("PromotionPackageName")
            Select Case dtPromoPackageSetting.Rows(index)("ForMemberBirthday")
                Case 1
                    ' The birthday year is appended: a setting named Birthday Gift, for a birthday
                    ' shifted to 2026, shows as Birthday Gift (2026).
                    packageDisplayName = packageDisplayName & " (" & birthDay.Year & ")"
                    If dtPromoPackageSetting.Rows(index)("IsInMonthOfBirthDay") = 1 Then
                        ' The range runs from the first to the last day of the birthday month:
                        ' adding one month and taking off a day lands on the month's end, so
                        ' February 2028 gives 1 Feb to 29 Feb. The year comes from the sale date,
                        ' which matches the shifted birthday's year whenever the month check
                        ' passed.
                        fromDate = New Date(saleDate.Year, birthDay.Month, 1)
                        toDate = fromDate.AddMonths(1).AddDays(-1)
                    Else
                        ' Day-window packages store the same range that the birthday filter
                        ' tested.
                        fromDate = birthDay.AddDays(-dtPromoPackageSetting.Rows(index)("DayBeforeBirthDay"))
                        toDate = birthDay.AddDays(dtPromoPackageSetting.Rows(index)("DayAfterBirthDay"))
                    End If
                    forBirthDayYear = birthDay.Year
                Case Else
                    ' Settings not tied to a birthday get a range from 1 Jan 2000 to 31 Dec 9999
                    ' and a ForBirthDayYear of 0.
                    fromDate = New Date(2000, 1, 1)
                    toDate = New Date(9999, 12, 31)
                    forBirthDayYear = 0
            End Select

            ' The trailing arguments give an empty remark, 0 for the already-used-all value, and
            ' False where the stored-row branch below passes True.
            promoPackageData = MemberPromotionPackage_Data.NewPromotonPackage(newPackageID, _
                                                                memberID, _
                                                                CInt(dtPromoPackageSetting.Rows(index)("PromotionPackageID")), _
                                                                CInt(dtPromoPackageSetting.Rows(index)("ForMemberBirthDay")), _
                                                                forBirthDayYear, _
                                                                fromDate, _
                                                                toDate, _
                                                                packageDisplayName, _
                                                                "", 0, False)

        Else
            ' A null stored date becomes Nothing, that is Date.MinValue.
            If IsDBNull(dr(0)("FromDate")) Then
                fromDate = Nothing
            Else
                fromDate = CDate(dr(0)("FromDate"))
            End If
            If IsDBNull(dr(0)("ToDate")) Then
                toDate = Nothing
            Else
                toDate = CDate(dr(0)("ToDate"))
            End If
            ' Null text columns are overwritten with empty strings in the shared stored-package
            ' table, because CStr on DBNull would throw.
            If IsDBNull(dr(0)("PackageDisplayName")) Then
                dr(0)("PackageDisplayName") = ""
            End If
            If IsDBNull(dr(0)("Remark")) Then
                dr(0)("Remark") = ""
            End If

            promoPackageData = MemberPromotionPackage_Data.NewPromotonPackage(CStr(dr(0)("PackageID")), _
                                                        CInt(dr(0)("MemberID")), _
                                                        CInt(dr(0)("PromotionPackageID")), _
                                                        CInt(dr(0)("IsMemberBirthDay")), _
                                                        CInt(dr(0)("ForBirthDayYear")), _
                                                        fromDate, _
                                                        toDate, _
                                                        CStr(dr(0)("PackageDisplayName")), _
                                                        CStr(dr(0)("Remark")), _
                                                        CInt(dr(0)("AlreadyUseAll")), _
                                                        True)

        End If

        Return promoPackageData

    End Function

    ''' <summary>
    ''' Fills the package's component and detail lists. Components come from the current settings
    ''' for its PromotionPackageID; for a stored package, each one is replaced by the stored
    ''' component of the same voucher type when there is one. With no settings, a stored package
    ''' keeps all its stored components and a new package gets none. Details are the stored rows not
    ''' in status 99, followed by enough new empty rows to reach each component's NoOfVoucher.
    ''' </summary>
    Private Sub AddOrCreatePromotionPackageComponentAndDetailFromDataTable(ByVal clsVariable As ClassGlobalVariable _
                                                        , ByRef promoPackage As MemberPromotionPackage_Data _
                                                        , ByVal dtPromoPackageComponentSetting As DataTable _
                                                        , ByVal dtPromoPackageComponentFromDB As DataTable _
                                                        , ByVal dtPromoPackageDetailFromDB As DataTable)

        Dim filterCondition As String = "PromotionPackageID = " & promoPackage.PromotionPackageID
        Dim dr() As DataRow = dtPromoPackageComponentSetting.Select(filterCondition)
        If dr.Length = 0 Then
            ' With no settings left for this package, only a stored package gets components, and
            ' they are copied as stored, with their recorded use counts.
            If promoPackage.IsInDB = True Then
                'เช็คข้อมูลใน DB ว่าเคยสร้าง Component แล้วหรือยัง
                filterCondition = "PackageID = '" & promoPackage.PackageID & "' "
                Dim newdr() As DataRow = dtPromoPackageComponentFromDB.Select(filterCondition)
                For i As Integer = 0 To newdr.Length - 1
                    If IsDBNull(newdr(i)("VoucherTypeName")) Then
                        newdr(i)("VoucherTypeName") = ""
                    End If
                    If IsDBNull(newdr(i)("VoucherHeader")) Then
                        newdr(i)("VoucherHeader") = ""
                    End If

                    promoPackage.PackageComponentList.Add(MemberPromotionPackageComponent_Data.NewPromotonPackageCompoennt(CInt(newdr(i)("VoucherTypeID")), _
                                                                                                                  CStr(newdr(i)("VoucherTypeName")), _
                                                                                                                  CStr(newdr(i)("VoucherHeader")), _
                                                                                                                  CInt(newdr(i)("TypeID")), _
                                                                                                                  CInt(newdr(i)("NoOfVoucher")), _
                                                                                                                  CInt(newdr(i)("NoOfUseVoucher"))))
                Next
            End If
        Else
            Dim newdr() As DataRow
            For i As Integer = 0 To dr.Length - 1
                ' A new package has no stored rows, so the empty array makes the setting row be
                ' used.
                If promoPackage.IsInDB = True Then
                    filterCondition = "PackageID = '" & promoPackage.PackageID & "' AND VoucherTypeID = " & dr(i)("VoucherTypeID")
                    newdr = dtPromoPackageComponentFromDB.Select(filterCondition)
                Else
                    newdr = New DataRow() {}
                End If

                ' With no stored component for this voucher type, the setting's voucher count is
                ' used and the use count starts at 0. Otherwise the stored row wins, including its
                ' NoOfVoucher. In this branch, a stored component whose voucher type is no longer
                ' in the settings is not added.
                If newdr.Length = 0 Then

                    If IsDBNull(dr(i)("VoucherTypeName")) Then
                        dr(i)("VoucherTypeName") = ""
                    End If
                    If IsDBNull(dr(i)("VoucherHeader")) Then
                        dr(i)("VoucherHeader") = ""
                    End If

                    promoPackage.PackageComponentList.Add(MemberPromotionPackageComponent_Data.NewPromotonPackageCompoennt(CInt(dr(i)("VoucherTypeID")), _
                                                                                                                  CStr(dr(i)("VoucherTypeName")), _
                                                                                                                  CStr(dr(i)("VoucherHeader")), _
                                                                                                                  CInt(dr(i)("TypeID")), _
                                                                                                                  CInt(dr(i)("NoOfVoucher")), _
                                                                                                                  0))
                Else
                    If IsDBNull(newdr(0)("VoucherTypeName")) Then
                        newdr(0)("VoucherTypeName") = ""
                    End If
                    If IsDBNull(newdr(0)("VoucherHeader")) Then
                        newdr(0)("VoucherHeader") = ""
                    End If

                    promoPackage.PackageComponentList.Add(MemberPromotionPackageComponent_Data.NewPromotonPackageCompoennt(CInt(newdr(0)("VoucherTypeID")), _
                                                                                                                  CStr(newdr(0)("VoucherTypeName")), _
                                                                                                                  CStr(newdr(0)("VoucherHeader")), _
                                                                                                                  CInt(newdr(0)("TypeID")), _
                                                                                                                  CInt(newdr(0)("NoOfVoucher")), _
                                                                                                                  CInt(newdr(0)("NoOfUseVoucher"))))
                End If

            Next
        End If

        ' detailID starts past the highest stored DetailID of this package, so stored IDs 1, 2 and
        ' 5 give 6. It is shared by every component, so new rows form one sequence across the
        ' whole package.
        Dim detailID As Integer = 1
        If dtPromoPackageDetailFromDB.Rows.Count <> 0 Then
            filterCondition = "PackageID = '" & promoPackage.PackageID & "'"
            dr = dtPromoPackageDetailFromDB.Select(filterCondition)
            For i As Integer = 0 To dr.Length - 1
                If detailID <= dr(i)("DetailID") Then
                    detailID = CInt(dr(i)("DetailID") + 1)
                End If
            Next
        End If

        Dim voucherID As Integer
        Dim noOfUseVoucher As Integer
        Dim useDateTime As Date
        Dim noOfUseInThisShop As Integer
        For Each promoComponent As MemberPromotionPackageComponent_Data In promoPackage.PackageComponentList
            If promoPackage.IsInDB = True Then
                filterCondition = "PackageID = '" & promoPackage.PackageID & "' AND VoucherTypeID = " & promoComponent.VoucherTypeID
                dr = dtPromoPackageDetailFromDB.Select(filterCondition)
            Else
                dr = New DataRow() {}
            End If

            noOfUseInThisShop = 0
            noOfUseVoucher = 0
            ' voucherID is counted per voucher type and starts past the highest stored VoucherID,
            ' including rows in status 99. New voucher IDs therefore never repeat a stored one of
            ' the same type.
            voucherID = 1
            For i As Integer = 0 To dr.Length - 1
                If voucherID <= dr(i)("VoucherID") Then
                    voucherID = CInt(dr(i)("VoucherID") + 1)
                End If

                ' Rows in status 99 are left out of the list and out of both counts. Every other
                ' row counts toward noOfUseVoucher, and only status 1 counts toward
                ' noOfUseInThisShop.
                If dr(i)("PackageStatus") <> 99 Then
                    If IsDBNull(dr(i)("UseDateTime")) Then
                        useDateTime = Nothing
                    Else
                        useDateTime = CDate(dr(i)("UseDateTime"))
                    End If
                    If IsDBNull(dr(i)("UseShopName")) Then
                        dr(i)("UseShopName") = ""
                    End If
                    If IsDBNull(dr(i)("VoucherTypeName")) Then
                        dr(i)("VoucherTypeName") = ""
                    End If
                    If IsDBNull(dr(i)("VoucherHeader")) Then
                        dr(i)("VoucherHeader") = ""
                    End If

                    ' Stored details are added with True as the last argument, while the new rows
                    ' added below pass False.
                    promoPackage.PackageDetailList.Add(MemberPromotionPackageDetail_Data.NewPromotonPackageCompoennt(CInt(dr(i)("DetailID")), _
                                                                                                                      CInt(dr(i)("VoucherTypeID")), _
                                                                                                                      CStr(dr(i)("VoucherTypeName")), _
                                                                                                                      CInt(dr(i)("VoucherID")), _
                                                                                                                      CStr(dr(i)("VoucherHeader")), _
                                                                                                                      CInt(dr(i)("TypeID")), _
                                                                                                                      CInt(dr(i)("PriceGroupID")), _
                                                                                                                      CInt(dr(i)("TransactionID")), _
                                                                                                                      CInt(dr(i)("ComputerID")), _
                                                                                                                      useDateTime, _
                                                                                                                      CInt(dr(i)("UseShopID")), _
                                                                                                                      CStr(dr(i)("UseShopName")), _
                                                                                                                      CInt(dr(i)("PackageStatus")), _
                                                                                                                      True))
                    If dr(i)("PackageStatus") = 1 Then
                        noOfUseInThisShop = noOfUseInThisShop + 1
                    End If
                    noOfUseVoucher = noOfUseVoucher + 1
                End If
            Next

            ' New empty details fill the gap up to NoOfVoucher. Take NoOfVoucher 5, kept rows with
            ' VoucherID 1 and 2, and a status-99 row with VoucherID 3: three rows are added, with
            ' VoucherID 4, 5 and 6. When the kept rows already reach NoOfVoucher, this loop does
            ' not run.
            For i As Integer = noOfUseVoucher To promoComponent.NoOfVoucher - 1
                promoPackage.PackageDetailList.Add(MemberPromotionPackageDetail_Data.NewPromotonPackageCompoennt(detailID, _
                                                                                                                  CInt(promoComponent.VoucherTypeID), _
                                                                                                                  promoComponent.VoucherTypeName, _
                                                                                                                  voucherID, _
                                                                                                                  promoComponent.VoucherHeader, _
                                                                                                                  promoComponent.TypeID, _
                                                                                                                  0, 0, 0, Nothing, 0, "", 0, False))

                detailID = detailID + 1
                voucherID = voucherID + 1
            Next

            ' When it differs, the component's use count is set to the number of status-1 rows,
            ' capped at NoOfVoucher, and flagged for update. A stored count of 3 with two status-1
            ' rows becomes 2.
            If promoComponent.NoOfUseVoucher <> noOfUseInThisShop Then
                promoComponent.NoOfUseVoucher = noOfUseInThisShop
                If promoComponent.NoOfUseVoucher >= promoComponent.NoOfVoucher Then
                    promoComponent.NoOfUseVoucher = promoComponent.NoOfVoucher
                End If
                promoComponent.IsUpdateData = True
            End If

        Next

    End Sub

#End Region


#Region "Reference No For Promotion Package"

    ''' <summary>
    ''' Builds the reference that ties a used package voucher to a transaction: package ID P, detail
    ''' 3, member 120 and voucher type 7 give P|3|120|7. The parse routine below and the reset code
    ''' rely on this field order.
    ''' </summary>
    Friend Function MemberPromotionPackage_CreateReferenceNoForPromotionPackage(ByVal packageID As String, _
                                                                 ByVal detailID As Integer, _
                                                                 ByVal memberID As Integer, _
                                                                 ByVal voucherTypeID As Integer) As String

        Return packageID & "|" & detailID & "|" & memberID & "|" & voucherTypeID

    End Function

    ''' <summary>
    ''' Parses a reference built as above back into its four fields. All outputs are cleared first,
    ''' and the first part is taken as the package ID unchanged. A later part that is missing or not
    ''' numeric leaves its field at 0, and parts after the fourth are ignored, so P|x|120 gives P,
    ''' 0, 120, 0.
    ''' </summary>
    Friend Sub MemberPromotionPackage_GetPromotionPackageDetailFromReferenceNo(ByVal referenceNo As String, _
                                                               ByRef packageID As String, _
                                                               ByRef detailID As Integer, _
                                                               ByRef memberID As Integer, _
                                                               ByRef voucherTypeID As Integer)

        packageID = ""
        detailID = 0
        memberID = 0
        voucherTypeID = 0

        Dim s() As String = Split(referenceNo, "|")

        Dim index As Integer = 0
        For i As Integer = 0 To s.Length - 1
            index = i
            If index = 0 Then
                packageID = s(i)
            ElseIf IsNumeric(s(i)) = False Then
                Continue For
            ElseIf index = 1 Then
                detailID = CInt(s(i))
            ElseIf index = 2 Then
                memberID = CInt(s(i))
            ElseIf index = 3 Then
                voucherTypeID = CInt(s(i))
            End If
        Next


    End Sub

#End Region

#Region "Reset Promotion Package and Recalculate Discount "

    ''' <summary>
    ''' Runs when the transaction's member changes to newMemberID. Package coupons and vouchers
    ''' whose reference names another member are removed from the transaction and reset. It returns
    ''' False only when the database reset fails, and hasResetPromotionPackage becomes True only
    ''' after a reset was committed.
    ''' </summary>
    Friend Function MemberPromotionPackage_CheckAndResetPromotionPackageAndReCalculateDiscountForCurrentMember(ByVal clsVariable As ClassGlobalVariable, _
                                    ByVal newMemberID As Integer, _
                                    ByRef transDetail As Data_TransactionDetail, _
                                    ByRef hasResetPromotionPackage As Boolean) As Boolean

        hasResetPromotionPackage = False

        Dim transCouponDetail As CouponDetail_Data
        Dim packageID As String
        Dim detailID, voucherTypeID As Integer
        ' These parallel arrays start empty and grow by one for each removed entry, so index i in
        ' every array describes the same entry.
        Dim resetPackageID(-1) As String, resetDetailID(-1), resetVoucherTypeID(-1) As Integer, resetReferenceNo(-1) As String
        Dim memberID As Integer
        packageID = ""
        ' This uses the same fixed-bound loop pattern as the setting filter: after RemoveAt, i = i
        ' - 1 rechecks the shifted entry, and the Count check stops the loop once it passes the
        ' end.
        For i As Integer = 0 To transDetail.TransactionDiscountDetail.CouponDetailList.Count - 1
            If i = transDetail.TransactionDiscountDetail.CouponDetailList.Count Then
                Exit For
            End If
            transCouponDetail = transDetail.TransactionDiscountDetail.CouponDetailList(i)
            ' Only entries with IsReuse 5 are parsed as package references. A reference with no
            ' numeric member part parses to member 0, so that entry is removed unless newMemberID
            ' is 0.
            If transCouponDetail.IsReuse = 5 Then
                MemberPromotionPackage_GetPromotionPackageDetailFromReferenceNo(transCouponDetail.ReferenceNo, packageID, detailID, memberID, voucherTypeID)
                If memberID <> newMemberID Then
                    ReDim Preserve resetPackageID(resetPackageID.Length)
                    resetPackageID(resetPackageID.Length - 1) = packageID

                    ReDim Preserve resetDetailID(resetDetailID.Length)
                    resetDetailID(resetDetailID.Length - 1) = detailID

                    ReDim Preserve resetVoucherTypeID(resetVoucherTypeID.Length)
                    resetVoucherTypeID(resetVoucherTypeID.Length - 1) = voucherTypeID

                    ReDim Preserve resetReferenceNo(resetReferenceNo.Length)
                    resetReferenceNo(resetReferenceNo.Length - 1) = transCouponDetail.ReferenceNo

                    ' Entries leave the transaction here, before the database reset below runs.
                    transDetail.TransactionDiscountDetail.CouponDetailList.RemoveAt(i)
                    i = i - 1
                End If
            End If
        Next

        Dim transVoucherDetail As VoucherDetail_Data
        ' Vouchers go through the same steps and add to the same arrays, so one reset covers
        ' coupons and vouchers together.
        For i As Integer = 0 To transDetail.TransactionDiscountDetail.VoucherDetailList.Count - 1
            If i = transDetail.TransactionDiscountDetail.VoucherDetailList.Count Then
                Exit For
            End If
            transVoucherDetail = transDetail.TransactionDiscountDetail.VoucherDetailList(i)
            If transVoucherDetail.IsReuse = 5 Then
                MemberPromotionPackage_GetPromotionPackageDetailFromReferenceNo(transVoucherDetail.ReferenceNo, packageID, detailID, memberID, voucherTypeID)
                If memberID <> newMemberID Then
                    ReDim Preserve resetPackageID(resetPackageID.Length)
                    resetPackageID(resetPackageID.Length - 1) = packageID

                    ReDim Preserve resetDetailID(resetDetailID.Length)
                    resetDetailID(resetDetailID.Length - 1) = detailID

                    ReDim Preserve resetVoucherTypeID(resetVoucherTypeID.Length)
                    resetVoucherTypeID(resetVoucherTypeID.Length - 1) = voucherTypeID

                    ReDim Preserve resetReferenceNo(resetReferenceNo.Length)
                    resetReferenceNo(resetReferenceNo.Length - 1) = transVoucherDetail.ReferenceNo

                    transDetail.TransactionDiscountDetail.VoucherDetailList.RemoveAt(i)
                    i = i - 1
                End If
            End If
        Next

        If resetPackageID.Length > 0 Then
            If ResetPromotionPackageInDatabaseAndSendToHQ(clsVariable, resetPackageID, resetDetailID, resetVoucherTypeID, resetReferenceNo, transDetail) = False Then
                Return False
            End If
            hasResetPromotionPackage = True
        End If

        Return True

    End Function

    ''' <summary>
    ''' Resets every package voucher named in referenceNoFromPromotionPackage, with no member check,
    ''' and deletes its pay-by-voucher rows for this transaction. An empty array returns True
    ''' without any database work; otherwise the result is that of the reset.
    ''' </summary>
    Friend Function MemberPromotionPackage_ResetPromotionPackageFromReferenceNo(ByVal clsVariable As ClassGlobalVariable, _
                                ByVal referenceNoFromPromotionPackage() As String, _
                                ByRef transDetail As Data_TransactionDetail) As Boolean

        Dim packageID As String = ""
        Dim detailID As Integer = 0
        Dim memberID As Integer = 0
        Dim voucherTypeID As Integer = 0
        Dim resetPackageID(-1) As String, resetDetailID(-1) As Integer, resetVoucherTypeID(-1) As Integer
        For i As Integer = 0 To referenceNoFromPromotionPackage.Length - 1
            MemberPromotionPackage_GetPromotionPackageDetailFromReferenceNo(referenceNoFromPromotionPackage(i), packageID, detailID, memberID, voucherTypeID)

            ReDim Preserve resetPackageID(resetPackageID.Length)
            resetPackageID(resetPackageID.Length - 1) = packageID

            ReDim Preserve resetDetailID(resetDetailID.Length)
            resetDetailID(resetDetailID.Length - 1) = detailID

            ReDim Preserve resetVoucherTypeID(resetVoucherTypeID.Length)
            resetVoucherTypeID(resetVoucherTypeID.Length - 1) = voucherTypeID
        Next

        If resetPackageID.Length > 0 Then
            ' The original reference strings, not the parsed fields, identify the payment rows to
            ' delete.
            If ResetPromotionPackageInDatabaseAndSendToHQ(clsVariable, resetPackageID, resetDetailID, resetVoucherTypeID, referenceNoFromPromotionPackage, transDetail) = False Then
                Return False
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Runs the detail, component and package updates and the payment deletion inside one
    ''' serializable transaction on the shared connection. The ID arrays must be parallel, so index
    ''' i of each describes the same voucher, and resetReferenceNo lists the payment references. It
    ''' returns False after a rollback and an error log entry, and sends to HQ only after a commit.
    ''' </summary>
    Private Function ResetPromotionPackageInDatabaseAndSendToHQ(ByVal clsVariable As ClassGlobalVariable _
                                        , ByVal resetPackageID() As String _
                                        , ByVal resetDetailID() As Integer _
                                        , ByVal resetVoucherTypeID() As Integer _
                                        , ByVal resetReferenceNo() As String _
                                        , ByRef transDetail As Data_TransactionDetail) As Boolean

        If resetPackageID.Length = 0 Then
            Return True
        End If

        If resetPackageID.Length > 0 Then
            ' The timestamp comes from the database server, so every row written by this reset
            ' shares one server time instead of the terminal clock.
            Dim dateTimeNow As String = FormatDateTimeForMySQL(GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))
            Dim trans As MySqlTransaction = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
            Try

                For i As Integer = 0 To resetPackageID.Length - 1
                    ' Each entry's detail row is updated with fixed values and the shared time,
                    ' and its component's use count gets one call with -1. Two entries of the same
                    ' voucher type therefore make two calls.
                    PromoPackageSQL.UpdatePromotionPackageDetail(clsVariable.POSDBUtil, clsVariable.POSConn, trans, resetPackageID(i), resetDetailID(i), 0, 0, 1, _
                                                                 0, 0, "NULL", 0, "", dateTimeNow)

                    PromoPackageSQL.UpdateNoOfUseInPromotionPackageComponent(clsVariable.POSDBUtil, clsVariable.POSConn, trans, resetPackageID(i), resetVoucherTypeID(i), -1)
                Next

                ' The package-level update runs once with the whole package ID array, which can
                ' hold the same package more than once.
                PromoPackageSQL.UpdateAlreadyUseAllInPackage(clsVariable.POSDBUtil, clsVariable.POSConn, trans, resetPackageID, 0, clsUtilData.POSShopID, dateTimeNow)

                POSDiscountMySQL.DeletePayByVoucherFrontFromReferenceNo(clsVariable.POSDBUtil, clsVariable.POSConn, trans, transDetail.TransactionID, transDetail.ComputerID, resetReferenceNo)

                trans.Commit()

            Catch ex As Exception
                ' Any failure rolls back every statement above, so none of the updates or the
                ' deletion remain. The error text, with transaction and computer IDs, goes to the
                ' error log.
                trans.Rollback()
                Dim msgError As String = "ResetPromotionPackageInDatabase Failed : TransactionID = " & transDetail.TransactionID & ", ComputerID = " & transDetail.ComputerID & " : " & ex.ToString()
                InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, msgError)
                Return False
            End Try
        End If

        ' The HQ send runs only after a commit and only under feature setting 2. Its error message
        ' is not checked, so a failed send still returns True.
        If clsUtilData.POSMemberPromotionPackageFeature = 2 Then
            Dim errorMsg As String = ""
            MemberPromotionPackage_SendPromotionPackageDataSetViaClsWebService(clsVariable.POSDBUtil, clsVariable.POSConn, resetPackageID, errorMsg)
        End If

        Return True

    End Function

#End Region

End Module
