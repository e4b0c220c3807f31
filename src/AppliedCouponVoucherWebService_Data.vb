''' <summary>
''' Groups applied coupon or voucher reference numbers by promotion. NewAppliedCouponVoucherData
''' builds one entry with a count of one and a one-element reference array.
''' NewAppliedCouponVoucherList walks parallel arrays of promotion IDs and references. It appends to
''' the entry whose promotion matches, or else creates one through that factory.
''' </summary>
Class AppliedCouponVoucherWebService_Data
    Public PromotionID As Integer
    Public NoCouponVoucher As Integer
    ''' <summary>
    ''' Starts as an empty array, so Length is zero rather than the field being Nothing.
    ''' </summary>
    Public ReferenceNo() As String = {}

    Shared Function NewAppliedCouponVoucherData(ByVal promoID As Integer, ByVal referenceNo As String) As AppliedCouponVoucherWebService_Data
        Dim appliedCouponVoucherData As New AppliedCouponVoucherWebService_Data

        With appliedCouponVoucherData
            .PromotionID = promoID
            .NoCouponVoucher = 1
            ReDim .ReferenceNo(0)
            .ReferenceNo(0) = referenceNo
        End With

        NewAppliedCouponVoucherData = appliedCouponVoucherData
    End Function

    Shared Function NewAppliedCouponVoucherList(ByVal promoID() As Integer, ByVal referenceNo() As String) As List(Of AppliedCouponVoucherWebService_Data)
        Dim appliedCouponVoucherDataList As New List(Of AppliedCouponVoucherWebService_Data)
        ' promoID and referenceNo are read by the same index, so referenceNo must be at least as
        ' long as promoID. An empty promoID returns an empty list. Example: IDs {5,7,5} with
        ' references {A,B,C} give two entries: 5 with count 2 and {A,C}, and 7 with count 1 and
        ' {B}.
        For IDX As Integer = 0 To promoID.Length - 1
            Dim promoFound As Boolean = False
            For Each appliedCouponVoucherData As AppliedCouponVoucherWebService_Data In appliedCouponVoucherDataList
                With appliedCouponVoucherData
                    If .PromotionID = promoID(IDX) Then
                        .NoCouponVoucher += 1
                        ' ReDim Preserve to the current Length grows the array by one slot,
                        ' keeping its size equal to NoCouponVoucher.
                        ReDim Preserve .ReferenceNo(.ReferenceNo.Length)
                        .ReferenceNo(.ReferenceNo.Length - 1) = referenceNo(IDX)
                        promoFound = True
                        ' Each promotion gets only one entry in the list, so the search can stop
                        ' at the first match.
                        Exit For
                    End If
                End With
            Next

            If promoFound = False Then
                appliedCouponVoucherDataList.Add(NewAppliedCouponVoucherData(promoID(IDX), referenceNo(IDX)))
            End If
        Next

        Return appliedCouponVoucherDataList
    End Function

End Class
