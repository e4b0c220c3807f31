' Applies and clears member, staff, bonus and coupon discounts on a POS transaction, with all
' results kept in transDetail.TransactionDiscountDetail. Bonus promotions are replayed from
' temporary records through CalculateNPromotionVersion6.CalculateNPromotion. The member and staff
' entry points look up a record by ID or by code and pass it to one private routine. That routine
' checks the record, picks a promotion and copies its settings into the transaction. Coupons and
' vouchers can be removed one at a time by index. Clearing all coupons first resets e-voucher use
' and deletes temporary manual-selection rows, and only then empties the list.
Imports POSTypeClass
Imports POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage
Imports POSEVoucherModule
Imports POSMySQL
Imports POSCreateCouponVoucherNo
Imports POSDBSQLFront
Imports FrontUtil
Imports FrontCenterObjectLib

Partial Module CalculateDiscountModule

    ''' <summary>
    ''' Runs only when isUseNPromotionVersion5 is False. It reads temporary bonus-promotion rows for
    ''' this transaction and computer, narrowed by onlyPriceGroupID. CalculateNPromotion is called
    ''' once for each run of consecutive rows that share the same BonusNPromoID and DiscountType.
    ''' The function returns True on every path, so callers cannot use the result to detect failure.
    ''' </summary>
    Friend Function CheckAndCalculateBonusPromoFromRecordTempData(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, ByVal onlyPriceGroupID As String) As Boolean
        If clsVariable.isUseNPromotionVersion5 = False Then
            Dim dtBonus As DataTable = POSDiscountMySQL.GetNBonusPromoRecordTempData(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, onlyPriceGroupID)
            If dtBonus.Rows.Count > 0 Then
                If FrontUtil.clsUtilData.POSSaveToLogFile = True Then
                    FrontUtil.clsUtilData.WriteDataToLogFile("Calculate Bonus Product Discount", "")
                End If

                Dim i As Integer = 0
                Dim promoAmountType As Integer
                ' Both trackers start at -1, so the first row is processed unless its
                ' BonusNPromoID and DiscountType are both -1.
                Dim savedBonusPromoID As Integer = -1
                Dim savedDiscountType As Integer = -1
                For i = 0 To dtBonus.Rows.Count - 1
                    ' Each row is compared only with the last processed row. Rows with (ID, type)
                    ' of (5,1), (5,1), (7,1), (5,1) give calls at indexes 0, 2 and 3, so a pair
                    ' that comes back later is calculated again.
                    If savedBonusPromoID <> dtBonus.Rows(i).Item("BonusNPromoID") Or _
                            savedDiscountType <> dtBonus.Rows(i).Item("DiscountType") Then
                        Try
                            ' When PromoAmountType is DBNull or cannot be converted, CInt throws
                            ' and the amount type falls back to 3.
                            promoAmountType = CInt(dtBonus.Rows(i).Item("PromoAmountType"))
                        Catch ex As Exception
                            promoAmountType = 3
                        End Try
                        ' CDate on DBNull would throw, so empty time bounds are written back into
                        ' the row as Date.MinValue before the call reads them.
                        If IsDBNull(dtBonus.Rows(i).Item("PriceFromTime")) = True Then
                            dtBonus.Rows(i).Item("PriceFromTime") = Date.MinValue
                        End If
                        If IsDBNull(dtBonus.Rows(i).Item("PriceToTime")) = True Then
                            dtBonus.Rows(i).Item("PriceToTime") = Date.MinValue
                        End If
                        ' Passes the promotion ID, the discount type converted to the DiscountType
                        ' enum, the amount type, the fixed values 1 and True, the row index i and
                        ' the two time bounds.
                        CalculateNPromotionVersion6.CalculateNPromotion(clsVariable, _
                           transDetail, _
                           "", _
                           CInt(dtBonus.Rows(i).Item("BonusNPromoID")), _
                           CType(CInt(dtBonus.Rows(i).Item("DiscountType")), DiscountType), _
                           promoAmountType, _
                           1, _
                           True, _
                           i, _
                           CDate(dtBonus.Rows(i).Item("PriceFromTime")), _
                           CDate(dtBonus.Rows(i).Item("PriceToTime")))

                        ' The trackers are updated only after the calculation, so the next row is
                        ' skipped only when it repeats this pair.
                        savedBonusPromoID = CInt(dtBonus.Rows(i).Item("BonusNPromoID"))
                        savedDiscountType = CInt(dtBonus.Rows(i).Item("DiscountType"))
                    End If
                Next
            End If
        End If


        Return True
    End Function

    ''' <summary>
    ''' Looks up the member or staff row by numeric ID and hands it to
    ''' RetrieveMemberOrStaffPromotionDetail. Any other discount type gives an empty table, and the
    ''' shared routine then returns False without showing a message.
    ''' </summary>
    Friend Function RetrieveMemberOrStaffPromotionDetailByID(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, ByVal memberStaffID As Integer, ByVal retrieveDiscountType As DiscountType) As Boolean
        Dim dtMemberStaffDetail As DataTable
        Select Case retrieveDiscountType
            Case DiscountType.MemberDiscountType
                dtMemberStaffDetail = POSDBSQLFront.POSMemberStaff.GetMemberDetail(clsVariable.POSDBUtil, clsVariable.POSConn, memberStaffID)
            Case DiscountType.StaffDiscountType
                dtMemberStaffDetail = POSDBSQLFront.POSMemberStaff.GetStaffDetail(clsVariable.POSDBUtil, clsVariable.POSConn, memberStaffID)
            Case Else
                dtMemberStaffDetail = New DataTable
        End Select

        ' The result is whatever the shared validation and assignment routine returns.
        Return RetrieveMemberOrStaffPromotionDetail(clsVariable, transDetail, dtMemberStaffDetail, retrieveDiscountType)

    End Function

    ''' <summary>
    ''' Code-based entry point. An empty code shows a prompt for member or staff and returns False.
    ''' Members are first resolved to an iMemberID, and the detail is then read by that ID. Staff
    ''' detail is read directly by code.
    ''' </summary>
    Friend Function RetrieveMemberOrStaffPromotionDetailByCode(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, ByVal memberStaffCode As String, ByVal retrieveDiscountType As DiscountType) As Boolean
        If Not memberStaffCode = "" Then
            Dim dtMemberStaffDetail As DataTable
            Select Case retrieveDiscountType
                Case DiscountType.MemberDiscountType

                    Dim isFound As Boolean
                    Dim objMemberInfo As New clsMemberInfo
                    ' When the shop property SearchMemberOnline is 1, the member is fetched
                    ' through GetMemberFromHqSetMemberLocal. Otherwise the lookup uses
                    ' GetMemberInfoFromMemberCode against the local connection.
                    If FrontUtil.clsUtilData.POSShopProperty("SearchMemberOnline") = 1 Then
                        isFound = FrontObjLib.GetMemberFromHqSetMemberLocal(clsVariable.POSConn, _
                                                                            clsVariable.POSDBUtil, _
                                                                            FrontUtil.clsUtilData.POSShopID, _
                                                                            memberStaffCode, _
                                                                            objMemberInfo)
                    Else
                        isFound = FrontObjLib.GetMemberInfoFromMemberCode(clsVariable.POSConn, _
                                                                          clsVariable.POSDBUtil, _
                                                                          memberStaffCode, _
                                                                          objMemberInfo)
                    End If

                    ' A failed member lookup stops here with the not-found message, before any
                    ' detail query runs.
                    If isFound = False Then
                        MessageDialog(FrontUtil.POSLanguageFunction.GetLanguageText(10, 30, "ไม่พบสมาชิกที่ใช้รหัสนี้ในฐานข้อมูล กรุณาตรวจสอบรหัสใหม่อีกครั้ง"), FrontUtil.POSLanguageFunction.GetLanguageText(10, 6, "ผิดพลาด"), MessageBoxIcon.Exclamation)
                        Return False
                    End If
                    ' Only the ID taken from objMemberInfo is used, so the detail row comes from
                    ' the local query whichever lookup path found the member.
                    dtMemberStaffDetail = POSDBSQLFront.POSMemberStaff.GetMemberDetail(clsVariable.POSDBUtil, clsVariable.POSConn, objMemberInfo.iMemberID)
                Case DiscountType.StaffDiscountType
                    dtMemberStaffDetail = POSDBSQLFront.POSMemberStaff.GetStaffDetail(clsVariable.POSDBUtil, clsVariable.POSConn, memberStaffCode)
                Case Else
                    dtMemberStaffDetail = New DataTable
            End Select

            Return RetrieveMemberOrStaffPromotionDetail(clsVariable, transDetail, dtMemberStaffDetail, retrieveDiscountType)
        Else
            ' Other discount types get no message and fall through to the final Return False.
            Select Case retrieveDiscountType
                Case DiscountType.MemberDiscountType
                    MessageDialog(POSLanguageFunction.GetLanguageText(10, 28, "กรุณาใส่รหัสสมาชิกก่อน"), FrontUtil.POSLanguageFunction.GetLanguageText(10, 6, "ผิดพลาด"), MessageBoxIcon.Exclamation)
                Case DiscountType.StaffDiscountType
                    MessageDialog(POSLanguageFunction.GetLanguageText(10, 29, "กรุณาใส่รหัสพนักงานก่อน"), FrontUtil.POSLanguageFunction.GetLanguageText(10, 6, "ผิดพลาด"), MessageBoxIcon.Exclamation)
            End Select
        End If
        Return False
    End Function

    ''' <summary>
    ''' Checks run in a fixed order: row exists, member expiration, Activated flag, then the member
    ''' daily-use limit. Identity fields are written only after all of these pass. The routine then
    ''' selects a promotion, checks OverPrice and item eligibility, and copies the promotion
    ''' settings. Only Rows(0) of the detail table is ever read.
    ''' </summary>
    Private Function RetrieveMemberOrStaffPromotionDetail(ByVal clsVariable As ClassGlobalVariable, _
                                                          ByVal transDetail As Data_TransactionDetail, _
                                                          ByVal dtMemberStaffDetail As DataTable, _
                                                          ByVal retrieveDiscountType As DiscountType) As Boolean

        'Check data retrieve by id is not found in database => msg found error and return false("Data_TransactionDetail.MemberDiscountID" variable still equal 0)
        If dtMemberStaffDetail.Rows.Count = 0 Then
            ' No message is shown for a discount type other than member or staff, but False is
            ' still returned.
            Select Case retrieveDiscountType
                Case DiscountType.MemberDiscountType
                    MessageDialog(POSLanguageFunction.GetLanguageText(10, 30, "ไม่พบสมาชิกที่ใช้รหัสนี้ในฐานข้อมูล กรุณาตรวจสอบรหัสใหม่อีกครั้ง"), FrontUtil.POSLanguageFunction.GetLanguageText(10, 6, "ผิดพลาด"), MessageBoxIcon.Exclamation)
                Case DiscountType.StaffDiscountType
                    MessageDialog(POSLanguageFunction.GetLanguageText(10, 31, "ไม่พบพนักงานที่ใช้รหัสนี้ในฐานข้อมูล กรุณาตรวจสอบรหัสใหม่อีกครั้ง"), FrontUtil.POSLanguageFunction.GetLanguageText(10, 6, "ผิดพลาด"), MessageBoxIcon.Exclamation)
            End Select
            Return False
        End If

        'Check member card expiration
        If retrieveDiscountType = DiscountType.MemberDiscountType Then
            ' A DBNull expiration is treated as never expiring.
            If IsDBNull(dtMemberStaffDetail.Rows(0).Item("MemberExpiration")) = False Then
                ' DateDiff counts days from the current POS date to the expiration date. An
                ' expiration of today gives 0 and is allowed. With a current date of the 10th and
                ' an expiration on the 9th, the result is -1, so the member is rejected.
                If DateDiff(DateInterval.Day, FrontUtil.clsUtilData.POSCurrentDate, CDate(dtMemberStaffDetail.Rows(0).Item("MemberExpiration"))) < 0 Then
                    MessageDialog(POSLanguageFunction.GetLanguageText(10, 32, "สมาชิกผู้นี้หมดอายุแล้ว กรุณาติดต่อเจ้าหน้าที่ด้วย"), FrontUtil.POSLanguageFunction.GetLanguageText(10, 6, "ผิดพลาด"), MessageBoxIcon.Exclamation)
                    Return False
                End If
            End If
        End If

        'Check card is active
        If dtMemberStaffDetail.Rows(0).Item("Activated") = 0 Then
            ' Reached when the Activated column equals 0. The message depends on whether the
            ' record is a member or staff. The same column is checked for both kinds of record.
            Select Case retrieveDiscountType
                Case DiscountType.MemberDiscountType
                    MessageDialog(POSLanguageFunction.GetLanguageText(10, 33, "สถานะของสมาชิกผู้นี้ไม่อยู่ในสถานะแอ็คทีฟ กรุณาติดต่อเจ้าหน้าที่ด้วย"), FrontUtil.POSLanguageFunction.GetLanguageText(10, 6, "ผิดพลาด"), MessageBoxIcon.Exclamation)
                Case DiscountType.StaffDiscountType
                    MessageDialog(POSLanguageFunction.GetLanguageText(10, 34, "สถานะของพนักงานผู้นี้ไม่อยู่ในสถานะแอ็คทีฟ กรุณาติดต่อเจ้าหน้าที่ด้วย"), FrontUtil.POSLanguageFunction.GetLanguageText(10, 6, "ผิดพลาด"), MessageBoxIcon.Exclamation)
            End Select
            Return False
        End If


        ' The only extra check in this block applies to members. Staff skip straight to the
        ' assignments below.
        Select Case retrieveDiscountType
            Case DiscountType.MemberDiscountType
                'Check member use n-promotion in limit number of use
                If pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyValue(FrontUtil.clsUtilData.POSProgramPropertyList, 153, 0) > 0 Then
                    If FrontCenterObjectLib.FrontObjLib.Member_CheckNumerOfUseInOneDay(clsVariable.POSConn, _
                                                                                        clsVariable.POSDBUtil, _
                                                                                        transDetail.TransactionID, _
                                                                                        transDetail.ComputerID, _
                                                                                        CInt(dtMemberStaffDetail.Rows(0).Item("MemberID"))) = False Then
                        Return False
                    End If
                End If
        End Select

        '---------------------------------------Set global property of member and staff discount---------------------------------------
        Dim dtPromotion As DataTable
        Select Case retrieveDiscountType
            Case DiscountType.MemberDiscountType
                ' Member ID, code and name are stored before any promotion is known. The name is
                ' first and last name joined by two spaces. These fields stay set when no
                ' promotion applies.
                transDetail.TransactionDiscountDetail.MemberDiscountID = CInt(dtMemberStaffDetail.Rows(0).Item("MemberID"))
                transDetail.TransactionDiscountDetail.MemberCode = CStr(dtMemberStaffDetail.Rows(0).Item("MemberCode"))
                transDetail.TransactionDiscountDetail.MemberName = CStr(dtMemberStaffDetail.Rows(0).Item("MemberFirstName") & "  " & dtMemberStaffDetail.Rows(0).Item("MemberLastName"))

                ' Promotions are looked up by the member's MemberGroupID and the transaction's
                ' SaleDate.
                dtPromotion = POSDiscountMySQL.GetMemberPromotion(clsVariable.POSDBUtil, clsVariable.POSConn, CInt(dtMemberStaffDetail.Rows(0).Item("MemberGroupID")), transDetail.SaleDate)
            Case DiscountType.StaffDiscountType
                transDetail.TransactionDiscountDetail.StaffDiscountID = CInt(dtMemberStaffDetail.Rows(0).Item("StaffID"))
                transDetail.TransactionDiscountDetail.StaffCode = CStr(dtMemberStaffDetail.Rows(0).Item("StaffCode"))
                transDetail.TransactionDiscountDetail.StaffName = CStr(dtMemberStaffDetail.Rows(0).Item("StaffFirstName") & "  " & dtMemberStaffDetail.Rows(0).Item("StaffLastName"))

                ' Staff promotions are looked up by StaffRoleID and SaleDate.
                dtPromotion = POSDiscountMySQL.GetStaffPromotion(clsVariable.POSDBUtil, clsVariable.POSConn, CInt(dtMemberStaffDetail.Rows(0).Item("StaffRoleID")), transDetail.SaleDate)
            Case Else
                dtPromotion = New DataTable
        End Select

        Dim selectedPromotionIndex As Integer
        ' GetSelectPromotionIndex chooses one row using the transaction OpenTime, all amount
        ' types, and the shop setting for timing by submit date-time. A result of -1 means no row
        ' applies.
        selectedPromotionIndex = GetSelectPromotionIndex(dtPromotion, transDetail.OpenTime, CalculateDiscountModule.FilterPromoAmountType.IncludeAllAmountType, FrontUtil.clsUtilData.POSCalculatePromotionBaseOnSubmitDateTime)
        ' With no promotion, the member or staff stays attached. Price group is set to 0, other
        ' promotions are allowed (1), receipt copy is 0, property is empty and both times are
        ' Date.MinValue. The function still returns True.
        If selectedPromotionIndex = -1 Then
            Select Case retrieveDiscountType
                Case DiscountType.MemberDiscountType
                    transDetail.TransactionDiscountDetail.MemberPriceGroupID = 0
                    transDetail.TransactionDiscountDetail.MemberAllowOtherPromo = 1
                    transDetail.TransactionDiscountDetail.MemberPrintReceiptCopy = 0
                    transDetail.TransactionDiscountDetail.MemberPromotionProperty = ""
                    transDetail.TransactionDiscountDetail.MemberPriceFromTime = Date.MinValue
                    transDetail.TransactionDiscountDetail.MemberPriceToTime = Date.MinValue
                Case DiscountType.StaffDiscountType
                    transDetail.TransactionDiscountDetail.StaffPriceGroupID = 0
                    transDetail.TransactionDiscountDetail.StaffAllowOtherPromo = 1
                    transDetail.TransactionDiscountDetail.StaffPrintReceiptCopy = 0
                    transDetail.TransactionDiscountDetail.StaffPromotionProperty = ""
                    transDetail.TransactionDiscountDetail.StaffPriceFromTime = Date.MinValue
                    transDetail.TransactionDiscountDetail.StaffPriceToTime = Date.MinValue
            End Select
            Return True
        End If

        'Check order total price is overprice or no
        If transDetail.TransactionSummary.fGrandTotalPrice < dtPromotion.Rows(selectedPromotionIndex).Item("OverPrice") Then
            ' A grand total below OverPrice is rejected, and the message shows OverPrice in price
            ' format. A total equal to OverPrice passes, so with OverPrice 500 a total of 499
            ' fails and 500 passes. The matching clear routine removes the identity fields set
            ' above.
            MessageDialog(FrontUtil.POSLanguageFunction.GetLanguageText(10, 35, "ไม่สามารถให้ใช้ส่วนลดนี้ได้ ส่วนลดนี้จะสามารถใช้ได้ก็ต่อเมื่อซื้อเกิน") & " " & Format(dtPromotion.Rows(selectedPromotionIndex).Item("OverPrice"), FrontUtil.clsUtilData.StringFormat_Price) & " " & FrontUtil.POSLanguageFunction.GetLanguageText(10, 15, "บาท"), FrontUtil.POSLanguageFunction.GetLanguageText(10, 36, "ไม่สามารถลดได้"), MessageBoxIcon.Exclamation)
            Select Case retrieveDiscountType
                Case DiscountType.MemberDiscountType
                    Call ClearMemberDiscountData(clsVariable, transDetail)
                Case DiscountType.StaffDiscountType
                    Call ClearStaffDiscountData(clsVariable, transDetail)
            End Select
            Return False
        End If

        'Check order item selected can use discount or no
        Select Case retrieveDiscountType
            Case DiscountType.MemberDiscountType
                ' The literal 1 for members and 3 for staff is passed along with the promotion's
                ' PriceGroupID. A False result clears the member data before returning False.
                If CheckOrderCanUseDiscount(clsVariable, transDetail, "", 1, CInt(dtPromotion.Rows(selectedPromotionIndex).Item("PriceGroupID"))) = False Then
                    Call ClearMemberDiscountData(clsVariable, transDetail)
                    Return False
                End If
            Case DiscountType.StaffDiscountType
                If CheckOrderCanUseDiscount(clsVariable, transDetail, "", 3, CInt(dtPromotion.Rows(selectedPromotionIndex).Item("PriceGroupID"))) = False Then
                    Call ClearStaffDiscountData(clsVariable, transDetail)
                    Return False
                End If
        End Select

        Dim promoExemptVAT As Integer
        ' If the VAT-exemption check fails, the function returns without calling
        ' ClearMemberDiscountData or ClearStaffDiscountData, unlike the two checks above. The
        ' promoExemptVAT value is stored into the discount detail later.
        If CheckSCDExemptVATFromPromotionDataTable(clsVariable, transDetail, dtPromotion, selectedPromotionIndex, promoExemptVAT) = False Then Return False
        'Check manual select promotion
        Dim manualSelectPromotion As Integer
        ' Manual promotion selection is checked with the literal 0. The resulting
        ' manualSelectPromotion is stored later in the same way as promoExemptVAT.
        If CheckManualSelectPromtoionFromPromotionDataTable(clsVariable, transDetail, dtPromotion, selectedPromotionIndex, 0, manualSelectPromotion) = False Then Return False

        'Check From and To time is null then set value
        If IsDBNull(dtPromotion.Rows(selectedPromotionIndex).Item("PriceFromTime")) = True Then
            ' Empty time bounds are replaced in the row so that the CDate conversions at the end
            ' of each branch do not throw.
            dtPromotion.Rows(selectedPromotionIndex).Item("PriceFromTime") = Date.MinValue
        End If
        If IsDBNull(dtPromotion.Rows(selectedPromotionIndex).Item("PriceToTime")) = True Then
            dtPromotion.Rows(selectedPromotionIndex).Item("PriceToTime") = Date.MinValue
        End If

        '------------------------------------------Set discount information in transDetail-------------------------------------
        Select Case retrieveDiscountType
            Case DiscountType.MemberDiscountType
                ' From here the selected promotion row is copied field by field into the member
                ' fields. The staff branch below mirrors this for the staff fields.
                transDetail.TransactionDiscountDetail.MemberOverPrice = CDec(dtPromotion.Rows(selectedPromotionIndex).Item("OverPrice"))
                transDetail.TransactionDiscountDetail.MemberPriceGroupID = CInt(dtPromotion.Rows(selectedPromotionIndex).Item("PriceGroupID"))
                transDetail.TransactionDiscountDetail.MemberDiscountAmountType = CInt(dtPromotion.Rows(selectedPromotionIndex).Item("AmountType"))
                transDetail.TransactionDiscountDetail.MemberAllowOtherPromo = CInt(dtPromotion.Rows(selectedPromotionIndex).Item("AllowOtherPromo"))
                Try
                    ' A missing, null or non-numeric DiscountFromMinPriceToMax column falls back
                    ' to 1.
                    transDetail.TransactionDiscountDetail.MemberDiscountFromMinPriceToMax = CInt(dtPromotion.Rows(selectedPromotionIndex).Item("DiscountFromMinPriceToMax"))
                Catch ex As Exception
                    transDetail.TransactionDiscountDetail.MemberDiscountFromMinPriceToMax = 1
                End Try

                Try
                    ' The NoPrintReceiptCopy column feeds the PrintReceiptCopy field directly. Any
                    ' failure to read or convert it gives 0.
                    transDetail.TransactionDiscountDetail.MemberPrintReceiptCopy = CInt(dtPromotion.Rows(selectedPromotionIndex).Item("NoPrintReceiptCopy"))
                Catch ex As Exception
                    transDetail.TransactionDiscountDetail.MemberPrintReceiptCopy = 0
                End Try

                transDetail.TransactionDiscountDetail.MemberPromoExemptVAT = promoExemptVAT
                transDetail.TransactionDiscountDetail.MemberManualSelectPromotion = manualSelectPromotion

                Try
                    ' The two fallbacks differ. A DBNull PromotionProperty becomes an empty
                    ' string, while an exception, such as a missing column, stores "0".
                    If IsDBNull(dtPromotion.Rows(selectedPromotionIndex).Item("PromotionProperty")) = True Then
                        dtPromotion.Rows(selectedPromotionIndex).Item("PromotionProperty") = ""
                    End If
                    transDetail.TransactionDiscountDetail.MemberPromotionProperty = CStr(dtPromotion.Rows(selectedPromotionIndex).Item("PromotionProperty"))
                Catch ex As Exception
                    transDetail.TransactionDiscountDetail.MemberPromotionProperty = "0"
                End Try

                transDetail.TransactionDiscountDetail.MemberPriceFromTime = CDate(dtPromotion.Rows(selectedPromotionIndex).Item("PriceFromTime"))
                transDetail.TransactionDiscountDetail.MemberPriceToTime = CDate(dtPromotion.Rows(selectedPromotionIndex).Item("PriceToTime"))
            Case DiscountType.StaffDiscountType
                ' Staff assignments follow the same columns and the same fallbacks as the member
                ' branch.
                transDetail.TransactionDiscountDetail.StaffOverPrice = CDec(dtPromotion.Rows(selectedPromotionIndex).Item("OverPrice"))
                transDetail.TransactionDiscountDetail.StaffPriceGroupID = CInt(dtPromotion.Rows(selectedPromotionIndex).Item("PriceGroupID"))
                transDetail.TransactionDiscountDetail.StaffDiscountAmountType = CInt(dtPromotion.Rows(selectedPromotionIndex).Item("AmountType"))
                transDetail.TransactionDiscountDetail.StaffAllowOtherPromo = CInt(dtPromotion.Rows(selectedPromotionIndex).Item("AllowOtherPromo"))
                Try
                    transDetail.TransactionDiscountDetail.StaffDiscountFromMinPriceToMax = CInt(dtPromotion.Rows(selectedPromotionIndex).Item("DiscountFromMinPriceToMax"))
                Catch ex As Exception
                    transDetail.TransactionDiscountDetail.StaffDiscountFromMinPriceToMax = 1
                End Try

                Try
                    transDetail.TransactionDiscountDetail.StaffPrintReceiptCopy = CInt(dtPromotion.Rows(selectedPromotionIndex).Item("NoPrintReceiptCopy"))
                Catch ex As Exception
                    transDetail.TransactionDiscountDetail.StaffPrintReceiptCopy = 0
                End Try

                transDetail.TransactionDiscountDetail.StaffPromoExemptVAT = promoExemptVAT
                transDetail.TransactionDiscountDetail.StaffManualSelectPromotion = manualSelectPromotion

                Try
                    If IsDBNull(dtPromotion.Rows(selectedPromotionIndex).Item("PromotionProperty")) = True Then
                        dtPromotion.Rows(selectedPromotionIndex).Item("PromotionProperty") = ""
                    End If
                    transDetail.TransactionDiscountDetail.StaffPromotionProperty = CStr(dtPromotion.Rows(selectedPromotionIndex).Item("PromotionProperty"))
                Catch ex As Exception
                    transDetail.TransactionDiscountDetail.StaffPromotionProperty = "0"
                End Try

                transDetail.TransactionDiscountDetail.StaffPriceFromTime = CDate(dtPromotion.Rows(selectedPromotionIndex).Item("PriceFromTime"))
                transDetail.TransactionDiscountDetail.StaffPriceToTime = CDate(dtPromotion.Rows(selectedPromotionIndex).Item("PriceToTime"))
        End Select
        Return True
    End Function


    ''' <summary>
    ''' An index outside 0 to Count-1 is ignored silently. Only the list entry is removed. No
    ''' e-voucher reset, ProcessWhenRemoveCouponDataFromList call or temporary-row deletion happens,
    ''' unlike ClearCouponDiscountData.
    ''' </summary>
    Friend Sub RemoveCouponFromList(ByVal clsVariable As ClassGlobalVariable, _
                                    ByVal transDetail As Data_TransactionDetail, _
                                    ByVal removeCouponIndex As Integer)
        If removeCouponIndex >= transDetail.TransactionDiscountDetail.CouponDetailList.Count Or removeCouponIndex < 0 Then Exit Sub

        Dim couponDetail As CouponDetail_Data = transDetail.TransactionDiscountDetail.CouponDetailList(removeCouponIndex)
        transDetail.TransactionDiscountDetail.CouponDetailList.RemoveAt(removeCouponIndex)

    End Sub
    ''' <summary>
    ''' Same bounds rule as coupon removal. An out-of-range index leaves VoucherDetailList
    ''' unchanged, and a valid one removes just that entry.
    ''' </summary>
    Friend Sub RemoveVoucherFromList(ByVal clsVariable As ClassGlobalVariable, _
                                    ByVal transDetail As Data_TransactionDetail, _
                                    ByVal removeVoucherIndex As Integer)
        If removeVoucherIndex >= transDetail.TransactionDiscountDetail.VoucherDetailList.Count Or removeVoucherIndex < 0 Then Exit Sub

        Dim voucherDetail As VoucherDetail_Data = transDetail.TransactionDiscountDetail.VoucherDetailList(removeVoucherIndex)
        transDetail.TransactionDiscountDetail.VoucherDetailList.RemoveAt(removeVoucherIndex)

    End Sub
    ''' <summary>
    ''' Order matters. E-voucher use is reset first, and a failure there shows a message and exits
    ''' with every coupon still in the list. After that, each coupon is passed to
    ''' ProcessWhenRemoveCouponDataFromList, temporary manual-selection rows are deleted by price
    ''' group, and the list is emptied last.
    ''' </summary>
    Friend Sub ClearCouponDiscountData(ByVal clsVariable As ClassGlobalVariable, _
                                       ByVal transDetail As Data_TransactionDetail)

        Dim loopCoupon As CouponDetail_Data
        '================================================================================================================
        '   Reset status และ use info ของ Voucher ต่างๆ ที่เลือกใช้ เมื่อ Ref ที่ใช้ใน Order ใบไหนก็ตามถูกลบโต๊ะ
        '================================================================================================================
        If FrontUtil.clsUtilData.POSEVoucherSetting.HasEVoucherFeature Then
            Dim strVoucherCodeToClearUse As String = ""
            ' The array starts empty so that the Length > 0 test below can skip the reset call
            ' when no coupon qualifies.
            Dim listEVoucherIDToClearUse As String() = New String(-1) {}

            For Each loopCoupon In transDetail.TransactionDiscountDetail.CouponDetailList
                ' Only coupons whose IsReuse equals 4 have their CouponNo gathered for the
                ' e-voucher reset.
                If loopCoupon.IsReuse = 4 Then
                    ' ReDim Preserve grows the array by one slot each time. With Length 2 it
                    ' becomes 3, and the new CouponNo goes into index 2.
                    ReDim Preserve listEVoucherIDToClearUse(listEVoucherIDToClearUse.Length)
                    listEVoucherIDToClearUse(listEVoucherIDToClearUse.Length - 1) = loopCoupon.CouponNo
                End If
            Next

            If listEVoucherIDToClearUse.Length > 0 Then
                ' On failure the dialog shows strVoucherCodeToClearUse as its text, and the sub
                ' exits before any coupon is processed or removed.
                If POSEVoucherModule.POSEVoucherModule.UseEVoucher_ReSetStatusAndUseInfoWhenDeleteVoucher(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail, listEVoucherIDToClearUse, strVoucherCodeToClearUse) = False Then
                    MessageDialog(strVoucherCodeToClearUse, FrontUtil.POSLanguageFunction.GetLanguageText(10, 6, "ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
            End If
        End If


        Dim strCouponSelectPromotion As String = ""
        For Each loopCoupon In transDetail.TransactionDiscountDetail.CouponDetailList

            ' Manual-selection price groups are collected as "3, 7, " while each coupon is
            ' processed in the same pass.
            If loopCoupon.IsManualSelectPromotion = 1 Then
                strCouponSelectPromotion = strCouponSelectPromotion & loopCoupon.PriceGroupID & ", "
            End If
            ProcessWhenRemoveCouponDataFromList(clsVariable, transDetail, loopCoupon)

        Next

        If strCouponSelectPromotion <> "" Then
            ' Mid drops the trailing ", ", so "3, 7, " becomes "3, 7" and splits into "3" and "7".
            ' A price group repeated across coupons is deleted once per occurrence, and each piece
            ' must convert with CInt.
            For Each strPriceGroupID As String In Split(Mid(strCouponSelectPromotion, 1, Len(strCouponSelectPromotion) - 2), ", ")
                POSDiscountMySQL.DeleteDataInOrderSelectPromotionTempFromPriceGroupID(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, CInt(strPriceGroupID))
            Next
        End If

        ' The list is emptied only after every coupon has been processed and the temporary rows
        ' deleted.
        transDetail.TransactionDiscountDetail.CouponDetailList.Clear()

    End Sub

End Module
