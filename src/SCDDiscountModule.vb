' Keeps a transaction's SCD detail and SCD order detail rows in the database in step with the
' promotions applied to it. IsTransactionHasSCDDetail finds an exempt-VAT promotion on the member,
' staff, coupon or voucher discounts. The two check routines then insert rows, through a dialog,
' or delete them. RefereshSCDDiscountOrder rebuilds the order detail rows from a ratio that
' GetSCDCalculateDiscountRatio derives from the stored SCD detail count. SCD detail rows should
' therefore be settled before the refresh. GetSCDExemptSalePriceAndVAT copies stored exempt
' amounts into a summary.
Imports POSTypeClass
Imports MySql.Data.MySqlClient
Imports pRoMiSeUtil.pRoMiSeUtil
Imports FrontUtil.clsUtilData
Imports System.Text

Module SCDDiscountModule

    Friend Sub CheckTransactionForSCDDetail(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail)
        Dim scdPromoID As Integer = -1
        ' A skip ID of -1 lets any exempt-VAT promotion count.
        Dim cnSCDDetail As Boolean = IsTransactionHasSCDDetail(clsVariable, transDetail, -1, scdPromoID)
        If cnSCDDetail = True Then
            'Check row in DB
            Dim tmpCount As Integer = 0
            ' canCancel is False here, and the returned row count is not used.
            InsertSCDDetailIfNotExist(clsVariable, transDetail, scdPromoID, False, tmpCount)
        Else
            ' Without the global SCD promotion flag no delete query is issued.
            If POSHasSCDPromotion = True Then
                'Here should not found SCD Detail 
                POSDiscountMySQL.DeleteSCDDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, 0)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Returns through noOfSCDData either the count the dialog reports or the number of rows that
    ''' already exist. When rows exist, no dialog is shown. Instead those rows are re-tagged with
    ''' promoID, so they follow whichever promotion is now applied.
    ''' </summary>
    Friend Sub InsertSCDDetailIfNotExist(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, ByVal promoID As Integer, ByVal canCancel As Boolean, ByRef noOfSCDData As Integer)
        Dim existSCDDetail As DataTable = POSDiscountMySQL.ListSCDDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID)
        If existSCDDetail.Rows.Count = 0 Then
            Dim frm As New frmSCDDiscountDetail(clsVariable, transDetail, promoID, canCancel)
            frm.ShowDialog()
            noOfSCDData = frm.NoOfSCDDetail
        Else
            noOfSCDData = existSCDDetail.Rows.Count
            POSDiscountMySQL.UpdatePriceGroupIDInSCDDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, promoID)
        End If
    End Sub

    ''' <summary>
    ''' Called when a promotion is removed, whose price group ID is passed as forClearPromoID. That
    ''' promotion is ignored in the check, so rows are deleted only if no other exempt-VAT promotion
    ''' remains on the transaction.
    ''' </summary>
    Friend Sub CheckForClearSCDDetailFromDBWhenRemovePromotion(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, ByVal forClearPromoID As Integer)
        Dim scdPromoID As Integer = -1
        Dim cnSCDDetail As Boolean = IsTransactionHasSCDDetail(clsVariable, transDetail, forClearPromoID, scdPromoID)
        If cnSCDDetail = False Then
            POSDiscountMySQL.DeleteSCDDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, 0)
        End If
    End Sub

    ''' <summary>
    ''' Returns True with scdPromoID set to the matching price group, or False with -1. Promotions
    ''' whose price group equals skipPromoID are ignored.
    ''' </summary>
    Private Function IsTransactionHasSCDDetail(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, ByVal skipPromoID As Integer, ByRef scdPromoID As Integer) As Boolean
        scdPromoID = -1
        Dim cnSCDDetail As Boolean = False
        If transDetail.TransactionDiscountDetail.MemberPromoExemptVAT = 1 And transDetail.TransactionDiscountDetail.MemberPriceGroupID <> skipPromoID Then
            scdPromoID = transDetail.TransactionDiscountDetail.MemberPriceGroupID
            cnSCDDetail = True
        End If
        ' Checked after the member discount, so if both qualify the staff price group ID is the
        ' one returned.
        If transDetail.TransactionDiscountDetail.StaffPromoExemptVAT = 1 And transDetail.TransactionDiscountDetail.StaffPriceGroupID <> skipPromoID Then
            scdPromoID = transDetail.TransactionDiscountDetail.StaffPriceGroupID
            cnSCDDetail = True
        End If

        ' Coupons and then vouchers are scanned only when neither member nor staff matched, and
        ' the first qualifying entry wins.
        If cnSCDDetail = False Then
            For Each obj As CouponDetail_Data In transDetail.TransactionDiscountDetail.CouponDetailList
                If obj.CouponPromoExemptVAT = 1 And obj.PriceGroupID <> skipPromoID Then
                    cnSCDDetail = True
                    scdPromoID = obj.PriceGroupID
                    Exit For
                End If
            Next
        End If

        If cnSCDDetail = False Then
            For Each obj As VoucherDetail_Data In transDetail.TransactionDiscountDetail.VoucherDetailList
                If obj.VoucherPromoExemptVAT = 1 And obj.PriceGroupID <> skipPromoID Then
                    cnSCDDetail = True
                    scdPromoID = obj.PriceGroupID
                    Exit For
                End If
            Next
        End If

        Return cnSCDDetail
    End Function

    ''' <summary>
    ''' Deletes every SCD order detail row for the transaction, then reinserts one row per order
    ''' line in a single batch. The price group of the first row is used for every line. Always
    ''' returns True with an empty resultText.
    ''' </summary>
    Friend Function RefereshSCDDiscountOrder(ByVal clsVariable As ClassGlobalVariable, ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean

        POSDiscountMySQL.DeleteSCDOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, 0)

        Dim tmpScdDiscount As Decimal

        Dim tmpScdDiscountPercent As Decimal
        Dim i As Integer
        Dim dtSCDMember As DataTable = POSDiscountMySQL.GetOrderDetailForSCDOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID)

        Dim tmpActualExcludeVAT As Decimal
        Dim tmpVATPlusSCD As Decimal
        Dim tmpSCDVAT As Decimal
        Dim tmpVATExcludeSCD As Decimal

        Dim sb As New StringBuilder

        If dtSCDMember.Rows.Count <> 0 Then
            Dim priceGroupID As Integer = CInt(dtSCDMember.Rows(0)("PriceGroupID"))
            Dim scdDiscount As Decimal
            Dim tmpVAT As Decimal
            ' The first row's IsManualSelectPromotion flag decides the ratio for all rows.
            scdDiscount = GetSCDCalculateDiscountRatio(clsVariable, transDetail, CInt(dtSCDMember.Rows(0)("IsManualSelectPromotion")))
            For i = 0 To dtSCDMember.Rows.Count - 1
                ' With ratio r, the stored SCDDiscount is scaled back, and the remaining price is
                ' multiplied by r. For example, SalePrice 100, SCDDiscount 20 and r 0.5 give
                ' 20*0.5/0.5 = 20, then (100-20)*0.5 = 40. When r is 1 the result is simply
                ' SalePrice.
                If scdDiscount <> 0 Then
                    tmpScdDiscountPercent = (dtSCDMember.Rows(i)("SCDDiscount") * (1 - scdDiscount)) / scdDiscount
                    tmpScdDiscountPercent = (dtSCDMember.Rows(i)("SalePrice") - tmpScdDiscountPercent) * scdDiscount
                Else
                    tmpScdDiscountPercent = 0
                End If

                ' Type 1 treats both amounts as VAT-inclusive and extracts the VAT. Type 2 treats
                ' them as VAT-exclusive and adds the VAT. Type 0 stores them without VAT.
                Select Case dtSCDMember.Rows(i)("VATType")
                    Case 1  'VAT Included
                        tmpVATPlusSCD = tmpScdDiscountPercent
                        tmpVAT = CalculateVATFor4Digit(tmpVATPlusSCD, POSShopVAT, POSNoDecimalDigitForCalculateVAT)
                        tmpActualExcludeVAT = tmpVATPlusSCD - tmpVAT
                        tmpScdDiscount = dtSCDMember.Rows(i)("SCDDiscount")
                        tmpSCDVAT = CalculateVATFor4Digit(tmpScdDiscount, POSShopVAT, POSNoDecimalDigitForCalculateVAT)
                        tmpVATExcludeSCD = tmpScdDiscount - tmpSCDVAT

                    Case 2  'VAT Excluded
                        tmpActualExcludeVAT = tmpScdDiscountPercent
                        tmpVAT = CalculateProductVATWithDecimalPosition(tmpActualExcludeVAT, POSShopVAT, POSNoDecimalDigitForCalculateVAT)
                        tmpVATPlusSCD = tmpActualExcludeVAT + tmpVAT
                        tmpVATExcludeSCD = dtSCDMember.Rows(i)("SCDDiscount")
                        tmpSCDVAT = CalculateProductVATWithDecimalPosition(tmpVATExcludeSCD, POSShopVAT, POSNoDecimalDigitForCalculateVAT)
                        tmpScdDiscount = tmpVATExcludeSCD + tmpSCDVAT

                    Case 0  'Non applicable
                        tmpVATPlusSCD = tmpScdDiscountPercent
                        tmpActualExcludeVAT = tmpVATPlusSCD
                        tmpVAT = 0
                        tmpScdDiscount = dtSCDMember.Rows(i)("SCDDiscount")
                        tmpVATExcludeSCD = tmpScdDiscount
                        tmpSCDVAT = 0
                End Select

                ' Each row's value string is followed by ", " so that all rows go into one insert.
                sb.Append(POSDiscountMySQL.StringForSCDOrderDetail(dtSCDDiscountOrderDetailField, transDetail.TransactionID, transDetail.ComputerID, CInt(dtSCDMember.Rows(i)("OrderDetailID")), priceGroupID, CInt(dtSCDMember.Rows(i)("ProductID")), CInt(dtSCDMember.Rows(i)("VATType")), tmpVATPlusSCD, tmpActualExcludeVAT, tmpVAT, tmpScdDiscount, tmpVATExcludeSCD, tmpSCDVAT) & ", ")
            Next i

            Dim tmpStr As String = sb.ToString
            ' Removes the final ", "; the row count check above guarantees at least one row was
            ' appended.
            tmpStr = Mid(tmpStr, 1, Len(tmpStr) - 2)

            POSDiscountMySQL.InsertGroupOfDataInSCDOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, dtSCDDiscountOrderDetailField, tmpStr)
        End If
        resultText = ""
        Return True

    End Function

    ''' <summary>
    ''' Both fields are zeroed first, so they stay 0 when the SCD flag is off, no row is found, or a
    ''' column is DBNull.
    ''' </summary>
    Friend Sub GetSCDExemptSalePriceAndVAT(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer, ByVal transComID As Integer, ByRef transSummary As Data_TransactionSummary)
        transSummary.fExemptVAT = 0
        transSummary.fExemptVAT_SalePrice = 0
        If POSHasSCDPromotion = False Then Exit Sub
        Dim dt As DataTable = POSDiscountMySQL.GetSCDExemptVATDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID)
        If dt.Rows.Count = 0 Then Exit Sub
        If IsDBNull(dt.Rows(0)("SalePrice")) = False Then
            transSummary.fExemptVAT_SalePrice = dt.Rows(0)("SalePrice")
        End If
        If IsDBNull(dt.Rows(0)("SalePriceVAT")) = False Then
            transSummary.fExemptVAT = dt.Rows(0)("SalePriceVAT")
        End If

    End Sub

    ''' <summary>
    ''' Returns 1 when there are no customers, when the promotion was picked manually, or when
    ''' stored SCD rows outnumber the customers. Otherwise it returns the rows per customer: 2 rows
    ''' with NoCustomer 4 gives 0.5.
    ''' </summary>
    Friend Function GetSCDCalculateDiscountRatio(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, ByVal isManualSelectPromotion As Integer) As Decimal
        If transDetail.NoCustomer = 0 Then Return 1
        If isManualSelectPromotion = 1 Then Return 1
        Dim existSCDDetail As DataTable = POSDiscountMySQL.ListSCDDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID)
        Dim calculateSCDDetail As Integer = existSCDDetail.Rows.Count
        If calculateSCDDetail > transDetail.NoCustomer Then
            Return 1
        Else
            Return calculateSCDDetail / transDetail.NoCustomer
        End If
    End Function

End Module
