' Plain stand-in for the maker's POSRedeemPoint library (POSRewardAndRedeemPoint): member reward
' points, their redemption for coupons and vouchers, and the sending of member promotion packages,
' all answered by the head office's member service on another machine. That service cannot be reached
' from here, so its calls answer as the callers handle a service that does not answer: no redemption
' is found and nothing is sent. The prepaid top-up of an ordered product is kept in the local database
' (OrderPrepaidTopupInfoFront), where the project reads and deletes it.
Imports MySql.Data.MySqlClient
Imports POSMySQL

Namespace POSRedeemPoint

    Public Class POSRewardAndRedeemPoint

        ''' <summary>Text given back when the head office's member service cannot be reached.</summary>
        Public Const MSG_SERVICE_NOT_REACHABLE As String = "The head office member service cannot be reached."

        ''' <summary>
        ''' Lets the member redeem points for coupons and vouchers of this sale. The member service
        ''' is not reachable, so nothing is redeemed: the list is empty and memberID stays the
        ''' transaction's member.
        ''' </summary>
        Public Shared Function RedeemPointDiscountInTransaction(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, _
                                                                ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByRef memberID As Integer) As List(Of POSTypeClass.NextReceiptCouponVoucher_Data)
            memberID = transDetail.TransactionDiscountDetail.MemberDiscountID
            Return New List(Of POSTypeClass.NextReceiptCouponVoucher_Data)
        End Function

        ''' <summary>
        ''' Gives back to the member the points of a redeemed coupon or voucher taken off the sale.
        ''' Redemptions are made at the member service only, which is not reachable, so there is
        ''' nothing to give back.
        ''' </summary>
        Public Shared Sub DeleteDiscountFromRedeem(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal voucherTypeID As Integer, _
                                                   ByVal couponVoucherNo As String, ByVal staffID As Integer, ByVal currentDate As Date, ByVal computerID As Integer)
        End Sub

        ''' <summary>
        ''' Sends the changed member promotion packages to head office. The service is not
        ''' reachable: nothing is sent and resultText says why.
        ''' </summary>
        Public Shared Sub MemberPromotionPackage_SendPromotionPackageDataSetViaClsWebService(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, _
                                                                                             ByVal packageID() As String, ByRef resultText As String)
            resultText = MSG_SERVICE_NOT_REACHABLE
        End Sub

        ''' <summary>
        ''' Records the top-up of a prepaid card bought as an order line (ForSystemType 0) in
        ''' OrderPrepaidTopupInfoFront: the order, the member, the amount and the price per unit.
        ''' </summary>
        Public Shared Function Prepaid_TopupPrepaidWhenAddProduct(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, _
                                                                  ByVal transID As Integer, ByVal transComID As Integer, ByVal orderID As Integer, _
                                                                  ByVal memberID As Integer, ByVal topupAmount As Decimal, ByVal topupPrice As Decimal, _
                                                                  ByVal dtPrepaidSetting As DataTable, ByRef resultText As String) As Boolean
            Try
                Dim args As New SqlArgs
                SqlRun.Execute(objCnn, Nothing, "Insert INTO OrderPrepaidTopupInfoFront(TransactionID, ComputerID, OrderDetailID, ForSystemType, " & _
                               "MemberID, TopupAmount, TopupPrice, InsertDateTime) Values(" & args.Add(transID) & ", " & args.Add(transComID) & ", " & _
                               args.Add(orderID) & ", 0, " & args.Add(memberID) & ", " & args.Add(topupAmount) & ", " & args.Add(topupPrice) & ", NOW())", args)
            Catch ex As Exception
                resultText = ex.Message
                Return False
            End Try
            resultText = ""
            Return True
        End Function

    End Class

End Namespace
