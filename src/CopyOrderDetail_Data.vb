''' <summary>
''' Carries the source and target identifiers of an order line copied from one transaction and
''' computer pair to another. It also holds the product, other product name, set, from and to
''' amounts, target unit price and submit time. Its shared factory fills every field from its
''' thirteen arguments and returns the new instance.
''' </summary>
Class CopyOrderDetail_Data
    Public FromTransactionID As Integer
    Public FromComputerID As Integer
    Public FromOrderID As Integer
    Public ToTransactionID As Integer
    Public ToComputerID As Integer
    Public ToOrderID As Integer
    Public ProductID As Integer
    Public OtherProductName As String
    Public ProductSet As Integer
    Public FromAmount As Decimal
    Public ToAmount As Decimal
    Public ToPricePerUnit As Decimal
    Public SubmitOrderDateTime As Date

    ''' <summary>
    ''' Arguments map one to one onto the fields in declaration order, with fromTransComID and
    ''' toTransComID filling FromComputerID and ToComputerID. Many arguments share a type, so
    ''' swapping two neighbouring Integer or Decimal arguments still compiles but stores wrong
    ''' values.
    ''' </summary>
    Shared Function NewCopyOrderData(ByVal fromTransID As Integer, ByVal fromTransComID As Integer, ByVal fromOrderID As Integer, ByVal toTransID As Integer, ByVal toTransComID As Integer, ByVal toOrderID As Integer, ByVal productID As Integer, ByVal otherProductName As String, ByVal productSet As Integer, ByVal fromAmount As Decimal, ByVal toAmount As Decimal, ByVal toPricePerUnit As Decimal, ByVal submitOrderDateTime As Date) As CopyOrderDetail_Data
        Dim copyOrderData As New CopyOrderDetail_Data

        With copyOrderData
            .FromTransactionID = fromTransID
            .FromComputerID = fromTransComID
            .FromOrderID = fromOrderID
            .ToTransactionID = toTransID
            .ToComputerID = toTransComID
            .ToOrderID = toOrderID
            .ProductID = productID
            .OtherProductName = otherProductName
            .ProductSet = productSet
            .FromAmount = fromAmount
            .ToAmount = toAmount
            .ToPricePerUnit = toPricePerUnit
            .SubmitOrderDateTime = submitOrderDateTime
        End With

        NewCopyOrderData = copyOrderData
    End Function

End Class
