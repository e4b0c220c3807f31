' Defines the in-memory product order line used in sales. It carries product identity and names,
' price bounds, promotion, printing, VAT, service charge, room and time booking, staff
' assignments, commission and session amounts. CopyProductOrder builds a new line from an existing
' one, resetting OrderID to zero and copying most other fields.
Imports System.Math
Imports MySql.Data.MySqlClient
Imports POSMySQL
Imports POSPrintJobOrder
Imports POSECouponModule
Imports POSDBSQLFront
Imports POSRedeemPoint
Imports System.Collections.Generic
Imports POSVoidAuthorizeModule
Imports POSOrderProcessSQL
Imports POSEVoucherModule


#Region "Product Order Type"
Public Class ProductOrder_Data
    Public OrderID As Integer
    Public SaleMode As Integer
    Public ProductID As Integer
    Public ProductCode As String
    Public ProductName As String
    Public ProductScreenName As String
    Public ProductName1 As String
    Public ProductName2 As String
    Public ProductName3 As String
    Public Amount As Decimal
    Public ProductPrice As Decimal
    Public RetailPrice As Decimal
    Public MinimumPrice As Decimal
    Public PromotionID As Integer
    Public PromotionNID As Integer
    Public DiscountAllow As Integer
    Public ProductSetType As Integer
    Public PrinterID As String
    Public VATType As Integer
    Public OrderStatus As Integer
    Public HasServiceCharge As Integer
    ''' <summary>
    ''' Defaults to an empty string, so a new line has a note that is not Nothing.
    ''' </summary>
    Public OrderNote As String = ""
    Public PrintStatus As Integer
    Public RoomID As Integer
    Public SubRoomID As Integer
    Public DurationTime As Integer
    Public StartTime As Date
    ''' <summary>
    ''' Each new instance starts with its own empty staff list.
    ''' </summary>
    Public StaffDetail As List(Of SpaStaff_Data) = New List(Of SpaStaff_Data)
    Public IsEdit As Boolean
    Public QueueNoInList As Integer

    Public CommissionPrice As Decimal
    Public CommissionVAT As Decimal

    Public SessionAmount As Decimal

    Public HistID As Integer
    Public HasMergeWithOtherPackage As Boolean = False

    ''' <summary>
    ''' pOriginal must not be Nothing, because its fields are read directly.
    ''' </summary>
    Shared Function CopyProductOrder(ByVal pOriginal As ProductOrder_Data) As ProductOrder_Data
        Dim Result As New ProductOrder_Data

        ' With OrderID set to 0, the copy does not carry the original's order identifier.
        Result.OrderID = 0

        Result.SaleMode = pOriginal.SaleMode
        Result.ProductID = pOriginal.ProductID
        Result.ProductCode = pOriginal.ProductCode
        ' Only ProductName is copied. ProductScreenName and ProductName1 to ProductName3 keep
        ' their default of Nothing in the copy.
        Result.ProductName = pOriginal.ProductName
        Result.Amount = pOriginal.Amount
        Result.ProductPrice = pOriginal.ProductPrice
        Result.RetailPrice = pOriginal.RetailPrice
        Result.MinimumPrice = pOriginal.MinimumPrice
        Result.PromotionID = pOriginal.PromotionID
        Result.PromotionNID = pOriginal.PromotionNID
        Result.DiscountAllow = pOriginal.DiscountAllow
        Result.ProductSetType = pOriginal.ProductSetType
        Result.PrinterID = pOriginal.PrinterID
        Result.VATType = pOriginal.VATType
        Result.OrderStatus = pOriginal.OrderStatus
        Result.HasServiceCharge = pOriginal.HasServiceCharge
        Result.OrderNote = pOriginal.OrderNote
        Result.PrintStatus = pOriginal.PrintStatus
        Result.RoomID = pOriginal.RoomID
        Result.SubRoomID = pOriginal.SubRoomID
        Result.DurationTime = pOriginal.DurationTime
        Result.StartTime = pOriginal.StartTime

        ' Only the list reference is copied, so the copy and the original share one StaffDetail
        ' list. Adding or removing staff through either one shows in both.
        Result.StaffDetail = pOriginal.StaffDetail

        Result.IsEdit = pOriginal.IsEdit
        Result.QueueNoInList = pOriginal.QueueNoInList

        Result.CommissionPrice = pOriginal.CommissionPrice
        Result.CommissionVAT = pOriginal.CommissionVAT
        Result.SessionAmount = pOriginal.SessionAmount

        Result.HistID = pOriginal.HistID
        Result.HasMergeWithOtherPackage = pOriginal.HasMergeWithOtherPackage

        ' The new instance is returned by assigning it to the function name.
        CopyProductOrder = Result
    End Function

End Class
#End Region
