''' <summary>
''' Holds one e-voucher detail row linking an order, product and voucher type to a serial and
''' voucher number, with a shared factory that fills all five fields from its arguments in one call.
''' </summary>
Class AddProductEVoucherDetail_Data
    Public OrderID As Integer
    Public ProductID As Integer
    Public VoucherTypeID As Integer
    Public VoucherSerialNumber As String
    Public VoucherNumber As String

    Shared Function NewProductEVoucherDetail(ByVal orderID As Integer, ByVal productID As Integer, ByVal voucherTypeID As Integer, ByVal voucherSerialNumber As String, ByVal voucherNumber As String) As AddProductEVoucherDetail_Data
        Dim productEVoucherDetailData As New AddProductEVoucherDetail_Data

        With productEVoucherDetailData
            .OrderID = orderID
            .ProductID = productID
            .VoucherTypeID = voucherTypeID
            .VoucherSerialNumber = voucherSerialNumber
            .VoucherNumber = voucherNumber
        End With

        ' Assigning to the function name sets the return value, and each call returns a newly
        ' created instance.
        NewProductEVoucherDetail = productEVoucherDetailData
    End Function

End Class
