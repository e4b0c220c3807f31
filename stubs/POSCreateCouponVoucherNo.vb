' Small working replacement for the maker's POSCreateCouponVoucherNo library: the numbers of the
' coupons and vouchers that a sale creates for the next receipt. The project only reads such numbers
' back, so this holds the kinds of created note and the reader of a created number.
' A created number is written as HEADER-CODE or HEADER-CODE-yyyyMMdd: the coupon or voucher header,
' a dash, the numeric code, and optionally a dash and the expiry date. For example "NX-15-20250131"
' is coupon/voucher header NX, code 15, valid until 31 January 2025.
Imports System.Globalization

Namespace POSCreateCouponVoucherNo

    ''' <summary>Kind of note a promotion creates for the next receipt (same values as the TypeID of coupons 4 and vouchers 5).</summary>
    Public Enum CREATE_NOTE_TYPE As Integer
        Coupon = 4
        Voucher = 5
    End Enum

    Public Class POSAutoCreateCouponVoucher

        ''' <summary>The parts of a created coupon or voucher number.</summary>
        Public Class NextCouponVoucher_Data
            Public CouponVoucherHeader As String = ""
            Public CouponVoucherCode As String = ""
            ''' <summary>Last day of use; Nothing when the number has no expiry date.</summary>
            Public ExpireDate As Date
        End Class

        ''' <summary>
        ''' Splits a created number (HEADER-CODE or HEADER-CODE-yyyyMMdd) into header, code and expiry
        ''' date. Returns False when the text is not written that way.
        ''' </summary>
        Public Shared Function RetrieveNextCouponVoucherInformation(ByVal couponVoucherNumber As String, ByRef nextCouponVoucherData As NextCouponVoucher_Data) As Boolean
            If couponVoucherNumber Is Nothing Then Return False
            Dim parts() As String = Trim(couponVoucherNumber).Split("-"c)
            If parts.Length < 2 Or parts.Length > 3 Then Return False

            Dim header As String = Trim(parts(0))
            Dim code As String = Trim(parts(1))
            If header = "" Or code = "" Then Return False
            For Each c As Char In code
                If Not Char.IsDigit(c) Then Return False
            Next

            Dim expireDate As Date = Nothing
            If parts.Length = 3 Then
                If Not Date.TryParseExact(Trim(parts(2)), "yyyyMMdd", CultureInfo.InvariantCulture, DateTimeStyles.None, expireDate) Then
                    Return False
                End If
            End If

            If nextCouponVoucherData Is Nothing Then nextCouponVoucherData = New NextCouponVoucher_Data
            nextCouponVoucherData.CouponVoucherHeader = header
            nextCouponVoucherData.CouponVoucherCode = code
            nextCouponVoucherData.ExpireDate = expireDate
            Return True
        End Function

    End Class

End Namespace
