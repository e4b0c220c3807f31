''' <summary>
''' Holds one member's promotion package in memory, along with two lists: one component per voucher
''' type, carrying issued and used counts, and one detail row per individual voucher. Each class has
''' a shared factory that copies its arguments into a new instance. UpdateNoUseVoucher rebuilds a
''' component's used count from the detail rows. The IsInDB and IsUpdateData flags are set here and
''' read by callers, and stay False until something sets them.
''' </summary>
Friend Class MemberPromotionPackage_Data
    Public PackageID As String
    Public MemberID As Integer
    Public PromotionPackageID As Integer
    Public IsMemberBirthDay As Integer
    Public ForBirthDayYear As Integer
    Public FromDate As Date
    Public ToDate As Date
    Public DisplayName As String
    Public Remark As String
    Public AlreadyUseAll As Integer
    ''' <summary>
    ''' Both lists start empty, so a new object never holds Nothing here, and the factory leaves
    ''' them empty for the caller to fill.
    ''' </summary>
    Public PackageComponentList As New List(Of MemberPromotionPackageComponent_Data)
    Public PackageDetailList As New List(Of MemberPromotionPackageDetail_Data)
    Public IsInDB As Boolean
    Public IsUpdateData As Boolean = False

    ''' <summary>
    ''' Copies each argument into a new instance; the lists stay empty and IsUpdateData keeps its
    ''' False default.
    ''' </summary>
    Shared Function NewPromotonPackage(ByVal packageID As String, ByVal memberID As Integer, _
                                       ByVal promoPackageID As Integer, ByVal isBirthDay As Integer, ByVal forBirthDayYear As Integer, ByVal fromDate As Date, ByVal toDate As Date, ByVal displayName As String, ByVal remark As String, ByVal alreadyUseAll As Integer, _
                                       ByVal isInDB As Boolean) As MemberPromotionPackage_Data
        Dim newObj As New MemberPromotionPackage_Data

        newObj.PackageID = packageID
        newObj.MemberID = memberID
        newObj.PromotionPackageID = promoPackageID
        newObj.IsMemberBirthDay = isBirthDay
        newObj.ForBirthDayYear = forBirthDayYear
        newObj.FromDate = fromDate
        newObj.ToDate = toDate
        newObj.DisplayName = displayName
        newObj.Remark = remark
        newObj.AlreadyUseAll = alreadyUseAll
        newObj.IsInDB = isInDB

        Return newObj
    End Function

    ''' <summary>
    ''' Recounts NoOfUseVoucher for the first component matching voucherTypeID, using only the
    ''' detail rows already loaded in PackageDetailList.
    ''' </summary>
    Sub UpdateNoUseVoucher(ByVal voucherTypeID As Integer)
        Dim isFoundCompo As Boolean
        Dim componentIndx As Integer = -1
        Dim row As Integer

        isFoundCompo = False
        ' The search stops at the first match, so any later component with the same voucher type
        ' is never updated. The comparison is between a String field and an Integer, which relies
        ' on VB conversion.
        For row = 0 To PackageComponentList.Count - 1
            If PackageComponentList(row).VoucherTypeID = voucherTypeID Then
                isFoundCompo = True
                componentIndx = row
                Exit For
            End If
        Next

        ' With no matching component, the method returns without changing any count or flag.
        If componentIndx = -1 Then
            Exit Sub
        End If

        ' Resetting to zero before counting makes repeated calls give the same total instead of
        ' adding onto the old one.
        PackageComponentList(componentIndx).NoOfUseVoucher = 0
        ' The component is flagged as changed even when the recount ends at the same value it had
        ' before.
        PackageComponentList(componentIndx).IsUpdateData = True

        ' Counts details of this voucher type whose PackageStatus is 1. For example, details of
        ' the type with statuses 1, 0 and 1 give NoOfUseVoucher = 2.
        For row = 0 To PackageDetailList.Count - 1
            If PackageDetailList(row).VoucherTypeID = voucherTypeID And _
                PackageDetailList(row).PackageStatus = 1 Then
                PackageComponentList(componentIndx).NoOfUseVoucher += 1
            End If
        Next
    End Sub
End Class

Friend Class MemberPromotionPackageComponent_Data
    Public VoucherTypeID As String
    Public VoucherTypeName As String
    Public VoucherHeader As String
    Public TypeID As Integer
    Public NoOfVoucher As Integer
    Public NoOfUseVoucher As Integer
    Public IsUpdateData As Boolean = False

    ''' <summary>
    ''' Copies its arguments into a new component; IsUpdateData stays False.
    ''' </summary>
    Shared Function NewPromotonPackageCompoennt(ByVal voucherTypeID As Integer, ByVal voucherTypeName As String, ByVal voucherHeader As String, ByVal typeID As Integer, ByVal noOfVoucher As Integer, ByVal noOfUseVoucher As Integer) As MemberPromotionPackageComponent_Data
        Dim newObj As New MemberPromotionPackageComponent_Data

        newObj.VoucherTypeID = voucherTypeID
        newObj.VoucherTypeName = voucherTypeName
        newObj.VoucherHeader = voucherHeader
        newObj.TypeID = typeID
        newObj.NoOfVoucher = noOfVoucher
        newObj.NoOfUseVoucher = noOfUseVoucher

        Return newObj
    End Function
End Class

Friend Class MemberPromotionPackageDetail_Data
    Public DetailID As Integer
    Public VoucherTypeID As Integer
    Public VoucherTypeName As String
    Public VoucherHeader As String
    Public VoucherID As Integer
    Public TypeID As Integer
    Public PriceGroupID As Integer
    Public TransactionID As Integer
    Public ComputerID As Integer
    Public UseDateTime As Date
    Public UseShopID As Integer
    Public UseShopName As String
    ''' <summary>
    ''' UpdateNoUseVoucher treats a value of 1 as a used voucher.
    ''' </summary>
    Public PackageStatus As Integer
    Public IsInDB As Boolean
    Public IsUpdateData As Boolean = False

    ''' <summary>
    ''' Copies its arguments into a new detail row; transComID is stored in ComputerID, and
    ''' IsUpdateData stays False.
    ''' </summary>
    Shared Function NewPromotonPackageCompoennt(ByVal detailID As Integer, _
                                                ByVal voucherTypeID As Integer, ByVal voucherTypeName As String, _
                                                ByVal voucherID As Integer, ByVal voucherHeader As String, _
                                                ByVal typeID As Integer, ByVal priceGroupID As Integer, _
                                                ByVal transID As Integer, ByVal transComID As Integer, _
                                                ByVal useDateTime As Date, _
                                                ByVal useShopID As Integer, ByVal useShopName As String, _
                                                ByVal packageStatus As Integer, ByVal isInDB As Boolean) As MemberPromotionPackageDetail_Data
        Dim newObj As New MemberPromotionPackageDetail_Data

        newObj.DetailID = detailID
        newObj.VoucherTypeID = voucherTypeID
        newObj.VoucherTypeName = voucherTypeName
        newObj.VoucherID = voucherID
        newObj.VoucherHeader = voucherHeader
        newObj.TypeID = typeID
        newObj.PriceGroupID = priceGroupID
        newObj.TransactionID = transID
        newObj.ComputerID = transComID
        newObj.UseDateTime = useDateTime
        newObj.UseShopID = useShopID
        newObj.UseShopName = useShopName
        newObj.PackageStatus = packageStatus
        newObj.IsInDB = isInDB

        Return newObj
    End Function
End Class
