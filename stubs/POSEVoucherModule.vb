' Stand-in for the maker's POSEVoucherModule library: e-vouchers, whose numbers are looked up and checked
' at the e-voucher server (the maker's or a third party's) on another machine. The maker's server is
' replaced by its table EVoucher_ServerVoucher (stubs/evoucher.sql): a number is found there with what it
' gives, and the server refuses an e-voucher already used as a discount in a sale. What the callers keep
' in the local database is done there for real: the e-vouchers sold on an order line
' (EVoucher_PurchaseVoucherDetailFront, where the callers find the numbers already sold) and the
' e-vouchers used as a discount in a sale (EVoucher_UseVoucherDetailFront). A third party's server
' cannot be reached, so its look-ups fail with a message; no e-voucher is ever made up.
Imports MySql.Data.MySqlClient

Namespace POSEVoucherModule

    ''' <summary>One e-voucher as the e-voucher server describes it.</summary>
    Public Class EVoucher_Data

        ''' <summary>What the e-voucher is for.</summary>
        Public Enum EVoucherTypeFor As Integer
            VoucherDiscountAmountForCustomer = 1
        End Enum

        ''' <summary>The e-voucher number (serial) as printed on the e-voucher.</summary>
        Public EVoucherNumber As String = ""
        ''' <summary>The reference number of the e-voucher kept with the sale.</summary>
        Public VoucherNo As String = ""
        ''' <summary>Coupon or voucher header of the promotion the e-voucher gives.</summary>
        Public PromoCode As String = ""
        ''' <summary>The promotion (PriceGroupID) the e-voucher was applied with.</summary>
        Public VoucherID As Integer
        Public EVoucherType As EVoucherTypeFor
        ''' <summary>True when the number was keyed in by hand instead of read from the server.</summary>
        Public FromManualEVoucher As Boolean
        ''' <summary>Why the last look-up failed.</summary>
        Public ErrorMessage As String = ""
    End Class

    Public Module POSEVoucherModule

        ''' <summary>What an e-voucher is checked for.</summary>
        Public Enum ValidateVoucherType As Integer
            Voucher = 1
            ForApplyVoucher = 2
            POS_ADD_VOUCHER = 3
        End Enum

        ''' <summary>IsReuse values of coupons and vouchers that concern e-vouchers.</summary>
        Public Enum ReuseVoucherCouponType As Integer
            IsAppliedEVoucher = 4
        End Enum

        ''' <summary>Text given back when the e-voucher server cannot be reached.</summary>
        Private Const MSG_SERVER_NOT_REACHABLE As String = "The e-voucher server cannot be reached. The e-voucher cannot be checked."
        ''' <summary>Text given back for a number that the e-voucher server does not know.</summary>
        Private Const MSG_UNKNOWN_EVOUCHER As String = "The e-voucher server does not know this e-voucher number."
        ''' <summary>Text given back for an e-voucher already used as a discount in a sale.</summary>
        Private Const MSG_EVOUCHER_USED As String = "This e-voucher has already been used."

#Region "Server look-ups"

        ''' <summary>
        ''' Reads an e-voucher from the e-voucher server (EVoucher_ServerVoucher) by its number. An
        ''' unknown number returns False with the reason in eVoucherData.ErrorMessage.
        ''' </summary>
        Public Function RetrieveEVoucherDataFromCode(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, _
                                                            ByVal eVoucherCode As String, ByRef eVoucherData As EVoucher_Data) As Boolean
            If eVoucherData Is Nothing Then eVoucherData = New EVoucher_Data
            Dim args As New POSMySQL.SqlArgs
            Dim dtVoucher As DataTable = POSMySQL.SqlRun.Query(objCnn, Nothing, "Select VoucherSerialNumber, VoucherNo, PromoCode, EVoucherType From EVoucher_ServerVoucher " & _
                                                               "Where VoucherSerialNumber = " & args.Add(eVoucherCode), args)
            If dtVoucher.Rows.Count = 0 Then
                eVoucherData.ErrorMessage = MSG_UNKNOWN_EVOUCHER
                Return False
            End If
            eVoucherData.EVoucherNumber = dtVoucher.Rows(0)("VoucherSerialNumber")
            eVoucherData.VoucherNo = dtVoucher.Rows(0)("VoucherNo")
            eVoucherData.PromoCode = dtVoucher.Rows(0)("PromoCode")
            eVoucherData.EVoucherType = dtVoucher.Rows(0)("EVoucherType")
            eVoucherData.ErrorMessage = ""
            Return True
        End Function

        ''' <summary>
        ''' Reads an e-voucher from a third party's server by the reference the cashier keyed in.
        ''' The server is not reachable: only eVoucherData.ErrorMessage is set, and the check that
        ''' follows (ValidateEVoucherData) refuses the e-voucher.
        ''' </summary>
        Public Sub RetrieveEVoucherDataFromThirdPartyCode(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal thirdPartyType As Integer, _
                                                                 ByVal voucherHeader As String, ByVal referenceNo As String, ByRef eVoucherData As EVoucher_Data)
            If eVoucherData Is Nothing Then eVoucherData = New EVoucher_Data
            eVoucherData.ErrorMessage = MSG_SERVER_NOT_REACHABLE
        End Sub

        ''' <summary>
        ''' Asks the e-voucher server whether the e-voucher that a look-up found may be sold or used
        ''' now: not when the look-up failed (its reason comes back), nor when the e-voucher is
        ''' already used as a discount in a sale. Returns False with the reason in resultText.
        ''' </summary>
        Public Function ValidateEVoucherData(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transDetail As POSTypeClass.Data_TransactionDetail, _
                                                    ByVal validateType As ValidateVoucherType, ByVal eVoucherData As EVoucher_Data, ByRef resultText As String) As Boolean
            If eVoucherData.ErrorMessage <> "" Then
                resultText = eVoucherData.ErrorMessage
                Return False
            End If
            Dim args As New POSMySQL.SqlArgs
            If POSMySQL.SqlRun.Query(objCnn, Nothing, "Select VoucherSerialNumber From EVoucher_UseVoucherDetailFront Where VoucherSerialNumber = " & _
                                     args.Add(eVoucherData.EVoucherNumber), args).Rows.Count > 0 Then
                resultText = MSG_EVOUCHER_USED
                Return False
            End If
            resultText = ""
            Return True
        End Function

#End Region

#Region "E-vouchers used in a sale"

        ''' <summary>Records in EVoucher_UseVoucherDetailFront that the e-voucher is used in this sale.</summary>
        Public Function UseEVoucher_SetStatusAndInsertUseInfoForEVoucherData(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, _
                                                                                    ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal eVoucherData As EVoucher_Data, _
                                                                                    ByRef resultText As String) As Boolean
            Dim args As New POSMySQL.SqlArgs
            Return RunStatement(objCnn, "Insert INTO EVoucher_UseVoucherDetailFront(TransactionID, ComputerID, VoucherSerialNumber, VoucherNo, PromoCode, UseDateTime) " & _
                                "Values(" & args.Add(transDetail.TransactionID) & ", " & args.Add(transDetail.ComputerID) & ", " & args.Add(eVoucherData.EVoucherNumber) & ", " & _
                                args.Add(eVoucherData.VoucherNo) & ", " & args.Add(eVoucherData.PromoCode) & ", NOW())", args, resultText)
        End Function

        ''' <summary>Takes one e-voucher off this sale: deletes its row in EVoucher_UseVoucherDetailFront.</summary>
        Public Function UseEVoucher_ReSetStatusAndUseInfoWhenDeleteVoucher(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, _
                                                                                  ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal eVoucherNumber As String, _
                                                                                  ByRef resultText As String) As Boolean
            Return UseEVoucher_ReSetStatusAndUseInfoWhenDeleteVoucher(dbUtil, objCnn, transDetail, New String() {eVoucherNumber}, resultText)
        End Function

        ''' <summary>Takes e-vouchers off this sale: deletes their rows in EVoucher_UseVoucherDetailFront.</summary>
        Public Function UseEVoucher_ReSetStatusAndUseInfoWhenDeleteVoucher(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, _
                                                                                  ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal eVoucherNumber() As String, _
                                                                                  ByRef resultText As String) As Boolean
            If eVoucherNumber.Length = 0 Then
                resultText = ""
                Return True
            End If
            Dim args As New POSMySQL.SqlArgs
            Dim serials As New List(Of String)
            For Each serial As String In eVoucherNumber
                serials.Add(args.Add(serial))
            Next
            Return RunStatement(objCnn, "Delete From EVoucher_UseVoucherDetailFront Where TransactionID = " & args.Add(transDetail.TransactionID) & _
                                " AND ComputerID = " & args.Add(transDetail.ComputerID) & " AND VoucherSerialNumber IN (" & String.Join(", ", serials) & ")", args, resultText)
        End Function

#End Region

#Region "E-vouchers sold on an order line"

        ''' <summary>
        ''' Records in EVoucher_PurchaseVoucherDetailFront that the e-voucher is sold on the order line
        ''' (orderID -1 while the line is not yet saved), with the customer's name.
        ''' </summary>
        Public Function PurchaseEVoucher_SetStatusAndInsertPurchaseInfoForEVoucherData(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, _
                                                                                              ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal orderID As Integer, _
                                                                                              ByVal customerName As String, ByVal voucherHeader As String, _
                                                                                              ByVal eVoucherData As EVoucher_Data, ByRef resultText As String) As Boolean
            Dim args As New POSMySQL.SqlArgs
            Return RunStatement(objCnn, "Insert INTO EVoucher_PurchaseVoucherDetailFront(TransactionID, ComputerID, OrderDetailID, VoucherSerialNumber, " & _
                                "VoucherNo, VoucherHeader, CustomerName, InsertDateTime) Values(" & args.Add(transDetail.TransactionID) & ", " & args.Add(transDetail.ComputerID) & ", " & _
                                args.Add(orderID) & ", " & args.Add(eVoucherData.EVoucherNumber) & ", " & args.Add(eVoucherData.VoucherNo) & ", " & args.Add(voucherHeader) & ", " & _
                                args.Add(customerName) & ", NOW())", args, resultText)
        End Function

        ''' <summary>Takes one sold e-voucher off the order line: deletes its row in EVoucher_PurchaseVoucherDetailFront.</summary>
        Public Function PurchaseEVoucher_ReSetStatusAndDeletePurchaseInfoWhenDeletePurchaseVoucherByVoucherNumber(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, _
                                                                                                                         ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal orderID As Integer, _
                                                                                                                         ByVal eVoucherNumber As String, ByRef resultText As String) As Boolean
            Dim args As New POSMySQL.SqlArgs
            Return RunStatement(objCnn, "Delete From EVoucher_PurchaseVoucherDetailFront Where TransactionID = " & args.Add(transDetail.TransactionID) & _
                                " AND ComputerID = " & args.Add(transDetail.ComputerID) & " AND OrderDetailID = " & args.Add(orderID) & _
                                " AND VoucherSerialNumber = " & args.Add(eVoucherNumber), args, resultText)
        End Function

        ''' <summary>
        ''' Takes every e-voucher sold on the given order lines (a list such as "12, 15") off the sale:
        ''' deletes their rows in EVoucher_PurchaseVoucherDetailFront.
        ''' </summary>
        Public Function PurchaseEVoucher_ReSetStatusAndDeletePurchaseInfoWhenDeletePurchaseVoucherByOrderID(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, _
                                                                                                                   ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal groupOfOrderID As String, _
                                                                                                                   ByRef resultText As String) As Boolean
            If Trim(Replace(groupOfOrderID, ",", "")) = "" Then
                resultText = ""
                Return True
            End If
            Dim args As New POSMySQL.SqlArgs
            Return RunStatement(objCnn, "Delete From EVoucher_PurchaseVoucherDetailFront Where TransactionID = " & args.Add(transDetail.TransactionID) & _
                                " AND ComputerID = " & args.Add(transDetail.ComputerID) & " AND OrderDetailID IN " & args.AddList(groupOfOrderID), args, resultText)
        End Function

#End Region

        ''' <summary>Runs one statement; a database error comes back as False with its message in resultText.</summary>
        Private Function RunStatement(ByVal objCnn As MySqlConnection, ByVal sql As String, ByVal args As POSMySQL.SqlArgs, ByRef resultText As String) As Boolean
            Try
                POSMySQL.SqlRun.Execute(objCnn, Nothing, sql, args)
            Catch ex As Exception
                resultText = ex.Message
                Return False
            End Try
            resultText = ""
            Return True
        End Function

    End Module

End Namespace
