' Clears one kind of discount (voucher, member, staff or other) from a transaction and keeps the
' promotion temp tables in step. It also lists promotions, copies the member name into the
' customer data, prepares order rows for display, rebuilds order promotion rows and adds columns
' to a pay-by-voucher table. Each Clear routine first deletes the temp rows for price groups the
' user picked by hand (ManualSelectPromotion = Short), then calls the matching Clear method on
' TransactionDiscountDetail. Clearing the member discount also sweeps out coupons and vouchers
' that need a member, and can then start a new discount calculation. All database work goes
' through clsVariable's POSDBUtil and POSConn against the transaction's TransactionID and
' ComputerID.
Imports POSTypeClass
Imports POSEVoucherModule

Imports POSMySQL
Imports POSMySQL.POSControl
Imports System.Data.Odbc
Imports FrontUtil

Partial Module CalculateDiscountModule

#Region "Function for Voucher"

    ''' <summary>
    ''' When the e-voucher feature is on, the vouchers whose IsReuse is 4 have their status reset
    ''' first, all in one call. If that reset fails, a message is shown and the sub returns before
    ''' any voucher data is touched, so the transaction keeps its vouchers. Otherwise each voucher
    ''' goes through ProcessWhenRemoveVoucherDataFromList, and the temp rows of its hand-picked
    ''' price groups are deleted. The voucher data is cleared last.
    ''' </summary>
    Friend Sub ClearVoucherDiscountData(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail)
        If FrontUtil.clsUtilData.POSEVoucherSetting.HasEVoucherFeature Then
            Dim szMsg As String = ""
            Dim eVoucherNoMustReUse() As String = {}
            For Each itemVou As VoucherDetail_Data In transDetail.TransactionDiscountDetail.VoucherDetailList
                If itemVou.IsReuse = 4 Then
                    ' Grows the array by one slot for each match. Starting from an empty array,
                    ' Count is 0, so ReDim gives a one-slot array and index 0 takes the voucher
                    ' number.
                    ReDim Preserve eVoucherNoMustReUse(eVoucherNoMustReUse.Count)
                    eVoucherNoMustReUse(eVoucherNoMustReUse.Count - 1) = itemVou.VoucherNo
                End If
            Next
            If eVoucherNoMustReUse.Length > 0 Then
                If POSEVoucherModule.POSEVoucherModule.UseEVoucher_ReSetStatusAndUseInfoWhenDeleteVoucher(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                                          transDetail, eVoucherNoMustReUse, szMsg) = False Then
                    POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(szMsg, POSLanguageFunction.GetLanguageText(10, 6, "ไม่สามารถดำเนินการต่อได้"), Windows.Forms.MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
            End If
        End If

        Dim szListPriceGroupID As String = ""
        ' Price group IDs are not de-duplicated. Two hand-picked vouchers in group 12 give "12,
        ' 12, ", so the delete below runs twice for that group.
        For Each itemVoucher As VoucherDetail_Data In transDetail.TransactionDiscountDetail.VoucherDetailList
            If itemVoucher.IsManualSelectPromotion = enumShortOrLong.Short Then
                szListPriceGroupID &= itemVoucher.PriceGroupID & ", "
            End If
            ProcessWhenRemoveVoucherDataFromList(clsVariable, transDetail, itemVoucher)
        Next
        If szListPriceGroupID <> "" Then
            ' Mid drops the trailing ", " separator, so "12, 15, " becomes "12, 15" before it is split
            ' and each ID goes through CInt.
            For Each szPriceGroupID As String In Split(Mid(szListPriceGroupID, 1, Len(szListPriceGroupID) - 2), ", ")
                POSDiscountMySQL.DeleteDataInOrderSelectPromotionTempFromPriceGroupID(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, CInt(szPriceGroupID))
            Next
        End If
        transDetail.TransactionDiscountDetail.ClearVoucherDiscountData()
    End Sub
#End Region

#Region "Function for Member"
    Friend Sub ClearMemberDiscountData(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail)
        ' The temp rows are deleted before the clear on the next step, while MemberPriceGroupID
        ' still holds the member's price group.
        If transDetail.TransactionDiscountDetail.MemberManualSelectPromotion = enumShortOrLong.Short Then
            POSDiscountMySQL.DeleteDataInOrderSelectPromotionTempFromPriceGroupID(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, transDetail.TransactionDiscountDetail.MemberPriceGroupID)
        End If

        transDetail.TransactionDiscountDetail.ClearMemberDiscountData()

        Dim bIsHasRequireMemberPromotion As Boolean = False
        ' The upper bound is fixed when the loop starts. If RemoveCouponFromList shortens the
        ' list, the guard below ends the loop once i passes the new Count. The i -= 1 makes the
        ' loop check the item that moved into slot i. Example: with [A(req), B, C(req)], A is
        ' removed, then B is checked at index 0 and C at index 1, and the loop exits at i = 1
        ' against Count 1.
        For i As Integer = 0 To transDetail.TransactionDiscountDetail.CouponDetailList.Count - 1
            If i >= transDetail.TransactionDiscountDetail.CouponDetailList.Count Then
                Exit For
            End If

            Dim itemCoupon As CouponDetail_Data = transDetail.TransactionDiscountDetail.CouponDetailList(i)
            If itemCoupon.IsRequireMember = enumYesNo.Yes Then
                bIsHasRequireMemberPromotion = True

                RemoveCouponFromList(clsVariable, transDetail, i)
                i -= 1
            End If
        Next

        ' Sweeps vouchers that need a member, using the same index-revisit pattern as the coupon
        ' loop above.
        For i As Integer = 0 To transDetail.TransactionDiscountDetail.VoucherDetailList.Count - 1
            If i >= transDetail.TransactionDiscountDetail.VoucherDetailList.Count Then
                Exit For
            End If

            Dim itemVoucher As VoucherDetail_Data = transDetail.TransactionDiscountDetail.VoucherDetailList(i)
            If itemVoucher.IsRequireMember = enumYesNo.Yes Then
                bIsHasRequireMemberPromotion = True

                RemoveVoucherFromList(clsVariable, transDetail, i)
                i -= 1
            End If
        Next

        If bIsHasRequireMemberPromotion Then
            Dim enDisPriority As DiscountType = DiscountType.Member
            ' Walks the configured priority order and takes the first Coupon or Staff entry,
            ' skipping any other type. With [Member, Staff, Coupon] the result is Staff. If
            ' neither type is listed, the value stays Member and no recalculation runs.
            For i As Integer = 0 To clsUtilData.CalculateDiscountPriority.Length - 1
                Select Case clsUtilData.CalculateDiscountPriority(i)
                    Case DiscountType.Coupon
                        enDisPriority = DiscountType.Coupon
                        Exit For
                    Case DiscountType.Staff
                        enDisPriority = DiscountType.Staff
                        Exit For
                End Select
            Next

            If enDisPriority <> DiscountType.Member Then
                'Calculate Discount
                Dim szSelectedPriceNPromoLongID As String = ""
                CalculateDiscount(clsVariable, transDetail, "", enDisPriority, szSelectedPriceNPromoLongID)
            End If
        End If
    End Sub

#End Region

#Region "Function for Staff"
    ''' <summary>
    ''' Works like the member clear, without the coupon and voucher sweep.
    ''' </summary>
    Friend Sub ClearStaffDiscountData(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail)
        If transDetail.TransactionDiscountDetail.StaffManualSelectPromotion = enumShortOrLong.Short Then
            POSDiscountMySQL.DeleteDataInOrderSelectPromotionTempFromPriceGroupID(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, transDetail.TransactionDiscountDetail.StaffPriceGroupID)
        End If
        transDetail.TransactionDiscountDetail.ClearStaffDiscountData()
    End Sub
#End Region

#Region "Function for Other"
    Friend Sub ClearOtherDiscountData(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail)
        transDetail.TransactionDiscountDetail.ClearOtherDiscountData()
    End Sub
#End Region

#Region "Function for manage information"

    ''' <summary>
    ''' Loads the promotion list for the current shop, computer and date, and always skips TypeID 7.
    ''' forDiscountType 0 keeps every other row, including type IDs the Select does not list. A
    ''' nonzero forDiscountType keeps only the TypeID that maps to that enumPromotionType value.
    ''' </summary>
    Friend Function ListPromotionInfo(ByVal clsVariable As ClassGlobalVariable, ByVal forLinkID As Integer, ByVal forDiscountType As Integer) As List(Of Data_PromotionInfo)
        Dim lstPromoInfo As List(Of Data_PromotionInfo) = New List(Of Data_PromotionInfo)
        Dim dtPromo As DataTable = POSDiscountMySQL.GetFastDiscountButtonOrListPromotion(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID, clsUtilData.POSComputerID, clsUtilData.POSCurrentDate, True, False)
        Dim enSelectPromoType As DiscountType
        For i As Integer = 0 To dtPromo.Rows.Count - 1
            If dtPromo.Rows(i).Item("TypeID") = 7 Then
                Continue For
            End If

            Dim bIsAdd As Boolean
            If forDiscountType = 0 Then
                bIsAdd = True
            Else
                bIsAdd = False
                Select Case dtPromo.Rows(i).Item("TypeID")
                    Case 1
                        If forDiscountType = enumPromotionType.Member Then
                            bIsAdd = True
                        End If
                    Case 3
                        If forDiscountType = enumPromotionType.ShopSale Then
                            bIsAdd = True
                        End If
                    Case 4
                        If forDiscountType = enumPromotionType.RetailPromotion Then
                            bIsAdd = True
                        End If
                    Case 5
                        If forDiscountType = enumPromotionType.Staff Then
                            bIsAdd = True
                        End If
                    Case 2
                        If forDiscountType = enumPromotionType.Voucher Then
                            bIsAdd = True
                        End If
                End Select
            End If
            ' A nonzero forLinkID also requires an equal LinkID. With forLinkID 12, a row with
            ' LinkID 12 stays, while LinkID 9 or a DBNull LinkID is dropped.
            If forLinkID <> 0 And bIsAdd = True Then
                If Not IsDBNull(dtPromo.Rows(i)("LinkID")) Then
                    If forLinkID = dtPromo.Rows(i)("LinkID") Then
                        bIsAdd = True
                    Else
                        bIsAdd = False
                    End If
                Else
                    bIsAdd = False
                End If
            End If
            ' This mapping differs from the filter above. TypeID 4 was filtered as
            ' enumPromotionType.RetailPromotion but is labelled DiscountType.Coupon here. Any
            ' unlisted TypeID is labelled RetailPromotion.
            Select Case dtPromo.Rows(i).Item("TypeID")
                Case 1
                    enSelectPromoType = DiscountType.Member
                Case 3
                    enSelectPromoType = DiscountType.ShopSale
                Case 4
                    enSelectPromoType = DiscountType.Coupon
                Case 5
                    enSelectPromoType = DiscountType.Staff
                Case 2
                    enSelectPromoType = DiscountType.Voucher
                Case Else
                    enSelectPromoType = DiscountType.RetailPromotion
            End Select
            If bIsAdd Then
                ' Writes an empty string back into the row, so NewPromotionInfo receives a string
                ' and not DBNull.
                If IsDBNull(dtPromo.Rows(i).Item("PromotionDescription")) Then dtPromo.Rows(i).Item("PromotionDescription") = ""
                lstPromoInfo.Add(Data_PromotionInfo.NewPromotionInfo(dtPromo.Rows(i).Item("PriceGroupID"), dtPromo.Rows(i).Item("PromotionPriceName") _
                                                                     , dtPromo.Rows(i).Item("PromotionDescription"), enSelectPromoType))
            End If
        Next
        Return lstPromoInfo
    End Function

#End Region
    ''' <summary>
    ''' Acts only when the customer's member ID differs from the discount's member ID. It saves the
    ''' name to the database, then copies it into the first and full name, blanks the last name and
    ''' copies the ID and code. A second call with the same member therefore does nothing.
    ''' </summary>
    Friend Sub SetMemberNameInTransaction(ByVal clsVariable As ClassGlobalVariable, ByRef transDetail As Data_TransactionDetail)
        If transDetail.CustomerDetail.iMemberID <> transDetail.TransactionDiscountDetail.MemberDiscountID Then
            POSDiscountMySQL.UpdateMemberNameInTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, transDetail.TransactionDiscountDetail.MemberName)
            transDetail.CustomerDetail.szCustomerFirstName = transDetail.TransactionDiscountDetail.MemberName
            transDetail.CustomerDetail.szCustomerLastName = ""
            transDetail.CustomerDetail.szCustomerFullName = transDetail.TransactionDiscountDetail.MemberName
            transDetail.CustomerDetail.iMemberID = transDetail.TransactionDiscountDetail.MemberDiscountID
            transDetail.CustomerDetail.szMemberCode = transDetail.TransactionDiscountDetail.MemberCode
        End If
    End Sub

#Region "Function for other function"
    ''' <summary>
    ''' When the transaction has an other-amount discount, each row's share of it is folded back
    ''' into CalculatePrice and then zeroed. For example, 90 with a share of 10 becomes 100 with 0.
    ''' Only the returned DataTable changes.
    ''' </summary>
    Friend Function GetAndSetOrderDetailForDisplayOrderDetail(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, ByVal groupOfOrderID As String) As DataTable
        Dim dtListOrderDetail As DataTable = POSDiscountMySQL.GetOrderDetailPriceCalculateTempDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, groupOfOrderID)
        If transDetail.TransactionDiscountDetail.OtherAmountDiscount <> 0 Then
            For i As Integer = 0 To dtListOrderDetail.Rows.Count - 1
                dtListOrderDetail.Rows(i).Item("CalculatePrice") += dtListOrderDetail.Rows(i).Item("EachProductOtherDiscount")
                dtListOrderDetail.Rows(i).Item("EachProductOtherDiscount") = 0
            Next
        End If
        Return dtListOrderDetail
    End Function
#End Region


    ''' <summary>
    ''' Orders that are sales-complete or have a receipt use iPriceNPromotionID; all other orders
    ''' use iPricePromotionID. The existing promotion rows for those IDs are deleted, and then new
    ''' rows are inserted. If no order has an ID, it returns True at once and nothing is deleted.
    ''' Every path returns True with resultText set to "".
    ''' </summary>
    Friend Function InsertOrderPromotionForPricePromotionAndBonusProduct(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        Dim szListPricePromotionID As String = ""
        For Each itemOrder As Data_OrderDetail In transDetail.OrderList
            If itemOrder.iOrderStatus = enumOrderStatus.OrderSalesComplete Or itemOrder.iOrderStatus = enumOrderStatus.CreatedReceipt Then
                If itemOrder.iPriceNPromotionID <> 0 Then
                    szListPricePromotionID &= itemOrder.iPriceNPromotionID & ", "
                End If
            Else
                ' The ID is used as a condition, so any nonzero value counts as true, the same as
                ' the <> 0 test above.
                If itemOrder.iPricePromotionID Then
                    szListPricePromotionID &= itemOrder.iPricePromotionID & ", "
                End If
            End If
        Next
        If szListPricePromotionID <> "" Then
            ' Mid drops the trailing ", ", so "5, 8, " is passed as "5, 8".
            POSDiscountMySQL.DeleteDataInOrderPromotionDetailFrontByPromoID(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, Mid(szListPricePromotionID, 1, Len(szListPricePromotionID) - 2))
        Else
            resultText = ""
            Return True
        End If

        Dim curDiscount As Decimal
        For Each itemOrder As Data_OrderDetail In transDetail.OrderList
            If itemOrder.iOrderStatus = enumOrderStatus.OrderSalesComplete Or itemOrder.iOrderStatus = enumOrderStatus.CreatedReceipt Then
                ' The discount is (retail price per unit - price per unit) × amount, so (50 - 40)
                ' × 3 = 30. Sales-complete or receipted orders insert a row even when the discount
                ' or iPriceNPromotionID is 0.
                curDiscount = (itemOrder.fRetailPricePerUnit - itemOrder.fPricePerUnit) * itemOrder.fAmount
                POSDiscountMySQL.InsertNPriceDiscountInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, itemOrder.iOrderID, itemOrder.iPriceNPromotionID, curDiscount, itemOrder.fTotalPrice)
            Else
                ' Other orders insert only when they have a price promotion, iProductSetType is
                ' not negative and the discount is not zero.
                If (itemOrder.iPricePromotionID <> 0) And (itemOrder.iProductSetType >= 0) Then
                    curDiscount = (itemOrder.fRetailPricePerUnit - itemOrder.fPricePerUnit) * itemOrder.fAmount
                    If curDiscount <> 0 Then
                        POSDiscountMySQL.InsertNPriceDiscountInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, itemOrder.iOrderID, itemOrder.iPricePromotionID, curDiscount, itemOrder.fTotalPrice)
                    End If
                End If
            End If
        Next

        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' The check on AuthorizeStaffID alone decides whether both columns are added. The rows already
    ''' present are filled with 0 and "", and rows added later are not filled.
    ''' </summary>
    Private Sub SetFieldForPayByVoucherDataTable(ByRef dtPayByVoucher As DataTable)
        If dtPayByVoucher.Columns.Contains("AuthorizeStaffID") = False Then
            dtPayByVoucher.Columns.Add("AuthorizeStaffID", Type.GetType("System.Int32"))
            dtPayByVoucher.Columns.Add("AuthorizeReason", Type.GetType("System.String"))

            For i As Integer = 0 To dtPayByVoucher.Rows.Count - 1
                dtPayByVoucher.Rows(i).Item("AuthorizeStaffID") = 0
                dtPayByVoucher.Rows(i).Item("AuthorizeReason") = ""
            Next
        End If
    End Sub

End Module
