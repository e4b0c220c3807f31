' Small working replacement for the maker's front-end utility library FrontUtil: the module clsUtilData (the session
' state that the front end sets before it calls the library: shop, computer, staff, sale date, shop/computer/sale-mode
' properties, program properties, formats, rounding and VAT settings, plus helpers that work on them), the module
' POSLanguageFunction (screen texts of the current language) and the small types the project reads from them.
' The links to outside systems (cash card, loyalty, BuzzeBee) are not reachable here and answer as unavailable.
Imports System.IO
Imports MySql.Data.MySqlClient
Imports POSMySQL

Namespace FrontUtil

    ''' <summary>Session state and helpers of the front end.</summary>
    Public Module clsUtilData

#Region "Enums and constants"
        ''' <summary>
        ''' How an added amount is put into the order list (POSAmountWhenAddOrderType): 0 adds it to a
        ''' matching line, 1 adds one line per unit, other values add a new line with the whole amount.
        ''' </summary>
        Public Enum AddAmountOrderType
            NotAddNewRow = 0
            SeparateLineAllProduct = 0
            k1Amount1Unit = 1
            kMovedAmount = 2
            AddOrder = 3
            SearchProduct = 4
        End Enum

        ''' <summary>What a product name is shown for; each maps to a language id of the session.</summary>
        Public Enum CurrentLangIDFor
            ProductName = 1
            ForCustomerBill = 2
            Report = 3
        End Enum

        ''' <summary>Order status values (OrderDetailFront.OrderStatusID); a new line is 1.</summary>
        Public Enum EnumOrderStatus
            Waiting = 0
            Process = 1
            VoidOrderBeforeSendToKitchen = 3
            VoidOrderAfterSendToKitchen = 4
            OrderSalesComplete = 7
            CreatedReceipt = 8
            pLastOrder = 9
        End Enum

        ''' <summary>Promotion kinds (the TypeID of the promotion list; VoucherDiscount is the voucher type of the discount summary).</summary>
        Public Enum enumPromotionType
            Member = 1
            Voucher = 2
            ShopSale = 3
            RetailPromotion = 4
            Staff = 5
            VoucherDiscount = 5
        End Enum

        ''' <summary>Checker systems of the shop (shop property HasCheckerSystem).</summary>
        Public Enum ePOSStaffCheckerWorkingSystemType
            NONE = 0
            DESK_WITH_CHECKER = 1
            CASHIER_WITH_CHECKER = 2
            KDS = 3
        End Enum

        ''' <summary>Discount kinds passed to the discount checks (6 is the other/bill discount).</summary>
        Public Enum DiscountBy
            OtherDiscount_Bill_Special = 6
        End Enum

        ''' <summary>Status icons of the flexible order list.</summary>
        Public Enum OrderStatusCode
            OrderStatusWait = 1
            OrderStatusPrint = 2
            OrderStatusFree = 3
            OrderStatusReturnToStock = 4
            OrderStatusMovedToPrint = 5
        End Enum

        ''' <summary>Sale modes of a product (1 is the normal sale mode).</summary>
        Public Enum ProductSaleModeCode
            NormalMode = 1
        End Enum

        ''' <summary>Structure types of comment lines in the flexible order list.</summary>
        Public Enum ProductStructureType
            ConditionProductSmartPhone = 14
            ConditionProductSmartCard = 15
        End Enum

        ''' <summary>Language page ids of screens.</summary>
        Public Const grpManageOrder As Integer = 5
        Public Const grpPrintOrderAndDeivery As Integer = 14
        Public Const grpPaymentTransaction As Integer = 5
#End Region

#Region "Shop, computer and staff"
        ''' <summary>Shop of the session.</summary>
        Public POSShopID As Integer
        ''' <summary>Computer of the session.</summary>
        Public POSComputerID As Integer
        ''' <summary>Logged-in staff.</summary>
        Public POSStaffData As New POSTypeClass.Data_StaffDetail
        ''' <summary>Current sale (business) date.</summary>
        Public POSCurrentDate As Date = Date.Today
        ''' <summary>Current sale date and time.</summary>
        Public POSCurrentDateTime As Date = Date.Now
        ''' <summary>Interface (shop type) the front runs as.</summary>
        Public POSCurrentInterface As POSTypeClass.ShopType = POSTypeClass.ShopType.Restaurant
        ''' <summary>Main system of the company.</summary>
        Public POSMainSystemCompany As POSTypeClass.MainSystemForCompany = POSTypeClass.MainSystemForCompany.PRIBEBEX
        ''' <summary>What the front program runs for (1: retail with amount buttons).</summary>
        Public POSFrontProgramFor As Integer

        ''' <summary>Shop property row (columns read by name, e.g. HasCheckerSystem).</summary>
        Public POSShopProperty As DataRow = NewPropertyRow(New String() {"AllowEditPrintedOrder", "CalculateServiceChargeWhenFreeBill", "DisplayReceiptVATableType",
            "FastFoodAddCustomerDetailForNewTransaction", "FastFoodVoidOrder", "HasBuffetFeature", "HasCheckerSystem", "IsServiceChargeIncludeVAT",
            "LockEditOrderAfterPrintBillDetail", "NotPrintOrderWhenCreateOrderProcess", "OrderSpaStaffByQueue", "SearchMemberOnline", "VoidBillProduceProductOption"},
            New String() {"ProductLevelName"})
        ''' <summary>Computer property row (columns read by name, e.g. PrintToKitchen).</summary>
        Public POSComputerProperty As DataRow = NewPropertyRow(New String() {"PrintToKitchen", "PrintVoidOrderOption", "RecordInOrderBook"}, New String() {})
        ''' <summary>Sale-mode properties of the KDS (columns SaleMode, InsertKDSWhenAddOrder).</summary>
        Public POSKDSSaleModeProperty As DataTable = NewTable("SaleMode", "InsertKDSWhenAddOrder")

        Private _posShopSaleModeProperty As DataTable = NewTable("SaleModeID", "SaleMode", "HasServiceCharge", "PositionPrefix", "PrefixText", "PrefixTextPrinting")
        ''' <summary>Sale modes of the shop (columns SaleModeID, SaleMode, HasServiceCharge, PositionPrefix, PrefixText ...).</summary>
        Public Property POSShopSaleModeProperty() As DataTable
            Get
                Return _posShopSaleModeProperty
            End Get
            Set(ByVal value As DataTable)
                _posShopSaleModeProperty = value
            End Set
        End Property
        ''' <summary>One row of the shop's sale modes.</summary>
        Public ReadOnly Property POSShopSaleModeProperty(ByVal rowIndex As Integer) As DataRow
            Get
                Return _posShopSaleModeProperty.Rows(rowIndex)
            End Get
        End Property

        ''' <summary>Program properties (columns ProgramPropertyID, PropertyValue, PropertyTextValue).</summary>
        Public POSProgramPropertyList As DataTable = NewTable("ProgramPropertyID", "PropertyValue", "PropertyTextValue")
#End Region

#Region "Table field lists"
        ''' <summary>Columns of OrderDetailFront (the front end fills each list with its table's columns).</summary>
        Public dtOrderDetailField As New DataTable
        ''' <summary>Columns of OrderProductSetLinkDetailFront.</summary>
        Public dtOrderProductSetLinkField As New DataTable
        ''' <summary>Columns of OrderTransactionFront.</summary>
        Public dtOrderTransactionField As New DataTable
        ''' <summary>Columns of OrderTransactionOtherIncomeDetailFront.</summary>
        Public dtOtherIncomeField As New DataTable
        ''' <summary>Columns of PayByVoucherFront.</summary>
        Public dtPayByVoucherField As New DataTable
        ''' <summary>Columns of Products.</summary>
        Public dtProductField As New DataTable
        ''' <summary>Columns of the change-order history table.</summary>
        Public dtHistoryOfChangeDetailField As New DataTable
        ''' <summary>Columns of the move-order history table.</summary>
        Public dtHistoryOfMoveOrderDetailField As New DataTable
#End Region

#Region "Formats, rounding, VAT and service charge"
        Public StringFormat_Price As String = "#,##0.00"
        Public StringFormat_Amount As String = "#,##0.##"
        Public StringFormat_Percent As String = "0.##"
        Public StringFormat_Date As String = "dd/MM/yyyy"
        Public StringFormat_Time As String = "HH:mm"
        Public StringFormat_DateTime As String = "dd/MM/yyyy HH:mm"
        ''' <summary>Culture name for displayed dates (empty: the current culture).</summary>
        Public CurrentCultureString As String = ""

        ''' <summary>VAT percent of the shop.</summary>
        Public POSShopVAT As Decimal = 7
        ''' <summary>Service charge percent of the shop.</summary>
        Public POSServiceCharge As Decimal
        Public POSServiceChargeType As POSTypeClass.ServiceChargeType = POSTypeClass.ServiceChargeType.BeforeDiscount
        Public POSNoDecimalDigitForCalculateVAT As Integer = 4
        Public POSNoDigitForRoundingDecimal As Integer = 2
        Public POSProductPriceRoundType As POSTypeClass.RoundType = POSTypeClass.RoundType.Normal
        Public POSEachDiscountRoundType As POSTypeClass.RoundType = POSTypeClass.RoundType.Normal
        Public POSDiscountRoundType As POSTypeClass.RoundType = POSTypeClass.RoundType.Normal
        Public POSServiceChargeRoundType As POSTypeClass.RoundType = POSTypeClass.RoundType.Normal
        Public POSVATRoundType As POSTypeClass.RoundType = POSTypeClass.RoundType.Normal
        Public POSTotalTransactionRoundType As POSTypeClass.RoundType = POSTypeClass.RoundType.Normal
#End Region

#Region "Discount and order settings"
        ''' <summary>Order in which discount kinds are calculated.</summary>
        Public CalculateDiscountPriority As New DiscountTypeList(New POSTypeClass.DiscountType() {POSTypeClass.DiscountType.Member, POSTypeClass.DiscountType.Staff,
                                                                        POSTypeClass.DiscountType.Coupon, POSTypeClass.DiscountType.Voucher, POSTypeClass.DiscountType.Other})
        ''' <summary>Discount kinds the front offers.</summary>
        Public POSAvailableDiscountType As POSTypeClass.DiscountType() = {POSTypeClass.DiscountType.MemberDiscount, POSTypeClass.DiscountType.EmployeeDiscount,
                                                                        POSTypeClass.DiscountType.CouponDiscount, POSTypeClass.DiscountType.VoucherDiscount, POSTypeClass.DiscountType.OtherDiscount}
        Public POSAmountWhenAddOrderType As Integer = AddAmountOrderType.NotAddNewRow
        Public POSAddProductInProductSetInOrder As Boolean
        Public POSAutoSubmitOrderForNotPrintProduct As Boolean
        Public POSBuffet_SaveNoCustomerByBuffetProductType As Integer
        Public POSCalculatePromotionBaseOnSubmitDateTime As Boolean
        Public POSCheckProductCanOrderTogetherFeature As Boolean
        Public POSDiscountFromRedeemPoint As Boolean
        Public POSDiscountHasSaleMode As Boolean
        Public POSDisplayOrderAtEndOfList As Boolean = True
        Public POSDisplayPriceAtProductSetParent As Boolean
        Public POSHasOrderUpdateDiscountPriceTable As Boolean
        Public POSHasPrepaidCardFeature As Boolean
        Public POSHasSCDPromotion As Boolean
        ''' <summary>Minutes that member input stays locked (0: not locked).</summary>
        Public POSLockInputMember As Integer
        Public POSManualSelectPromotion As Boolean
        ''' <summary>Member promotion package feature (0 off, 1 local, 2 with head office).</summary>
        Public POSMemberPromotionPackageFeature As Integer
        Public POSOrderingFromWebAPIFeature As Boolean
        Public POSOutOfStockType As POSTypeClass.OutOfStockProduct = POSTypeClass.OutOfStockProduct.Config
        Public POSSwitchProductNameInFront As Boolean
        Public POSSaveToLogFile As Boolean
        ''' <summary>Folder of the log file (empty: POSManageOrderLog under the temp folder).</summary>
        Public POSLogFolder As String = ""
        Public InputCouponVoucherDelimeter As String = ""
        Public InputCouponVoucherFrontPartDigit As Integer
        Public InputCouponVoucherReadFromBarCode As Boolean
        ''' <summary>Spa staff queue: hours per range and minutes per range.</summary>
        Public noRangeInHour As Integer = 1
        Public noMinuteInRange As Integer = 60
        Public POSEVoucherSetting As New EVoucherSetting
        Public POSConvertNPromoToBonusProduct As New ConvertNPromoToBonusProductSetting
        Public DepositSaleMode_ConfigSetting As New DepositSaleModeSetting
        Public POSLink2OtherSystem As New Link2OtherSystemSetting
        Public POSPTTProperty As New PTTPropertySetting
#End Region

#Region "Languages"
        ''' <summary>Language id of product names on the front screen (0: ProductName, n: ProductNamen).</summary>
        Public POSCurrentLangID As Integer
        ''' <summary>Language id of product names on customer bills.</summary>
        Public POSLangIDForCustomerBill As Integer
        ''' <summary>Language id of product names in reports.</summary>
        Public POSLangIDForReport As Integer
        ''' <summary>Language id of product names on the second (customer) screen.</summary>
        Public POSLangIDForProductNameIn2dScreen As Integer

        ''' <summary>Language id of product names on the front screen.</summary>
        Public Function GetCurrentLangIDForProductName() As Integer
            Return POSCurrentLangID
        End Function

        ''' <summary>Language id of product department names on the front screen.</summary>
        Public ReadOnly Property GetCurrentLangIDForProductDeptName() As Integer
            Get
                Return POSCurrentLangID
            End Get
        End Property

        Private Function GetLangIDFor(ByVal langIDFor As Integer) As Integer
            Select Case langIDFor
                Case CurrentLangIDFor.ForCustomerBill
                    Return POSLangIDForCustomerBill
                Case CurrentLangIDFor.Report
                    Return POSLangIDForReport
                Case Else
                    Return POSCurrentLangID
            End Select
        End Function

        ''' <summary>
        ''' Product name in the language set for this use: Products.ProductNamen for language n, or the given name
        ''' for language 0 or when that column is empty.
        ''' </summary>
        Public Function GetProductNameBaseOnCurrentLanguageID(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal langIDFor As Integer,
                                                              ByVal productID As Integer, ByVal defaultProductName As String) As String
            Dim langID As Integer = GetLangIDFor(langIDFor)
            If langID <= 0 Then Return defaultProductName
            Dim args As New SqlArgs
            Dim result As Object = SqlRun.Scalar(objCnn, Nothing, "SELECT ProductName" & langID & " FROM Products WHERE ProductID = " & args.Add(productID), args)
            If result Is Nothing OrElse CStr(result) = "" Then Return defaultProductName
            Return CStr(result)
        End Function

        ''' <summary>
        ''' Puts the name of the language set for this use into the ProductName column of rows read from Products
        ''' (column ProductNamen for language n; empty names keep ProductName).
        ''' </summary>
        Public Sub SetProductNameBaseOnCurrentLanguageID(ByVal langIDFor As Integer, ByVal dtProduct As DataTable)
            Dim langID As Integer = GetLangIDFor(langIDFor)
            If langID <= 0 OrElse dtProduct Is Nothing Then Exit Sub
            Dim langColumn As String = "ProductName" & langID
            If Not dtProduct.Columns.Contains(langColumn) OrElse Not dtProduct.Columns.Contains("ProductName") Then Exit Sub
            For Each row As DataRow In dtProduct.Rows
                If Not IsDBNull(row(langColumn)) AndAlso CStr(row(langColumn)) <> "" Then row("ProductName") = row(langColumn)
            Next
        End Sub
#End Region

#Region "Helpers"
        ''' <summary>Round type from its stored number (POSTypeClass.RoundType; unknown numbers round normally).</summary>
        Public Function SetRoundingTypeVariable(ByVal roundingType As Integer) As POSTypeClass.RoundType
            Select Case roundingType
                Case POSTypeClass.RoundType.NoRound, POSTypeClass.RoundType.Normal, POSTypeClass.RoundType.Truncate
                    Return CType(roundingType, POSTypeClass.RoundType)
                Case Else
                    Return POSTypeClass.RoundType.Normal
            End Select
        End Function

        ''' <summary>Price without VAT from a price that includes VAT.</summary>
        Public Function CalculateProductPriceExcludeVAT(ByVal priceIncludeVAT As Decimal, ByVal vatPercent As Decimal) As Decimal
            Return priceIncludeVAT * 100 / (100 + vatPercent)
        End Function

        ''' <summary>
        ''' True when splitting discountAmount over the rows in proportion to their column value needs decimals
        ''' (the amount or any share is not a whole number); False when whole shares do.
        ''' </summary>
        Public Function IsWeightDiscountWithDecimalDigit(ByVal dtData As DataTable, ByVal discountAmount As Decimal, ByVal totalValue As Decimal, ByVal columnName As String) As Boolean
            If discountAmount <> Decimal.Truncate(discountAmount) Then Return True
            If totalValue = 0 OrElse dtData Is Nothing Then Return False
            For Each row As DataRow In dtData.Rows
                If IsDBNull(row(columnName)) Then Continue For
                Dim share As Decimal = discountAmount * CDec(row(columnName)) / totalValue
                If share <> Decimal.Truncate(share) Then Return True
            Next
            Return False
        End Function

        ''' <summary>Staff id, code and names read from the Staffs table (an empty staff when not found).</summary>
        Public Function RetrieveStaffDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffID As Integer) As POSTypeClass.Data_StaffDetail
            Dim staff As New POSTypeClass.Data_StaffDetail
            Dim args As New SqlArgs
            Dim dt As DataTable = SqlRun.Query(objCnn, Nothing, "SELECT StaffID, StaffCode, StaffFirstName, StaffLastName FROM Staffs WHERE StaffID = " & args.Add(staffID), args)
            If dt.Rows.Count > 0 Then
                Dim row As DataRow = dt.Rows(0)
                staff.iStaffID = CInt(row("StaffID"))
                staff.szStaffCode = If(IsDBNull(row("StaffCode")), "", CStr(row("StaffCode")))
                staff.szStaffFirstName = If(IsDBNull(row("StaffFirstName")), "", CStr(row("StaffFirstName")))
                staff.szStaffLastName = If(IsDBNull(row("StaffLastName")), "", CStr(row("StaffLastName")))
            End If
            Return staff
        End Function

        ''' <summary>Shows a typed amount with the price format, keeping the caret at the end.</summary>
        Public Sub FormatTextBoxForInsertAmount(ByVal txtAmount As TextBox)
            If Not IsNumeric(txtAmount.Text) OrElse txtAmount.Text.EndsWith(".") Then Exit Sub
            Dim decimals As Integer = 0
            Dim pointAt As Integer = txtAmount.Text.IndexOf("."c)
            If pointAt >= 0 Then decimals = txtAmount.Text.Length - pointAt - 1
            Dim formatted As String = CDec(txtAmount.Text).ToString("#,##0" & If(decimals > 0, "." & New String("0"c, decimals), ""))
            If formatted <> txtAmount.Text Then
                txtAmount.Text = formatted
                txtAmount.SelectionStart = txtAmount.Text.Length
            End If
        End Sub

        ''' <summary>Appends a line (time, text and detail) to the day's log file in POSLogFolder.</summary>
        Public Sub WriteDataToLogFile(ByVal logText As String, Optional ByVal detailText As String = "")
            Dim folder As String = POSLogFolder
            If folder = "" Then folder = Path.Combine(Path.GetTempPath(), "POSManageOrderLog")
            Directory.CreateDirectory(folder)
            Dim line As String = Date.Now.ToString("yyyy-MM-dd HH:mm:ss.fff") & vbTab & logText
            If detailText <> "" Then line &= vbTab & detailText
            File.AppendAllText(Path.Combine(folder, "POSLog_" & Date.Now.ToString("yyyyMMdd") & ".txt"), line & Environment.NewLine)
        End Sub

        Private Function NewTable(ByVal ParamArray columnNames() As String) As DataTable
            Dim dt As New DataTable
            For Each name As String In columnNames
                dt.Columns.Add(name)
            Next
            Return dt
        End Function

        Private Function NewPropertyRow(ByVal intColumns() As String, ByVal textColumns() As String) As DataRow
            Dim dt As New DataTable
            For Each name As String In intColumns
                dt.Columns.Add(name, GetType(Integer)).DefaultValue = 0
            Next
            For Each name As String In textColumns
                dt.Columns.Add(name, GetType(String)).DefaultValue = ""
            Next
            Dim row As DataRow = dt.NewRow()
            dt.Rows.Add(row)
            Return row
        End Function
#End Region

    End Module

    ''' <summary>Screen texts of the current language.</summary>
    Public Module POSLanguageFunction
        ''' <summary>Texts of the current language (columns PageID, TextID, LangText); the front end loads them.</summary>
        Public POSLanguageTextData As DataTable

        ''' <summary>The text of a page and text id in the current language, or the default text when it has none.</summary>
        Public Function GetLanguageText(ByVal pageID As Integer, ByVal textID As Integer, ByVal defaultText As String) As String
            If POSLanguageTextData Is Nothing Then Return defaultText
            For Each row As DataRow In POSLanguageTextData.Rows
                If CInt(row("PageID")) = pageID AndAlso CInt(row("TextID")) = textID Then
                    If IsDBNull(row("LangText")) OrElse CStr(row("LangText")) = "" Then Return defaultText
                    Return CStr(row("LangText"))
                End If
            Next
            Return defaultText
        End Function
    End Module

    ''' <summary>A list of discount types that also answers Length, as an array does.</summary>
    Public Class DiscountTypeList
        Inherits List(Of POSTypeClass.DiscountType)

        Public Sub New(ByVal discountTypes As IEnumerable(Of POSTypeClass.DiscountType))
            MyBase.New(discountTypes)
        End Sub

        ''' <summary>Number of types in the list.</summary>
        Public ReadOnly Property Length() As Integer
            Get
                Return Count
            End Get
        End Property
    End Class

    ''' <summary>Button colours of the front screens.</summary>
    Public Class clsBtnColor
        Public Shared clNormal As Color = Color.FromArgb(240, 240, 234)
        Public Shared clActive As Color = Color.FromArgb(128, 128, 255)
        Public Shared clDept As Color = Color.FromArgb(255, 224, 192)
        Public Shared clItem As Color = Color.FromArgb(192, 255, 192)
    End Class

    ''' <summary>Enums of the front screens.</summary>
    Public Class clsFrontEnum
        ''' <summary>
        ''' Kitchen state of an order line. The kitchen states lie past the order statuses that the
        ''' order SQL writes (1 submitted, 2 new, 3 void, 5-8 bonus and changed lines).
        ''' </summary>
        Public Enum OrderDetailStatus
            ConfirmReadyToKitchen = 9
            SentWorkingByKitchen = 10
            KitchenServing = 11
            OrderCancelMaster = 4
            OrderCancelChild = 5
        End Enum
    End Class

    ''' <summary>Header of a transaction history record.</summary>
    Public Class Data_TransactionHistoryHeader
        ''' <summary>Kinds of recorded history operations.</summary>
        Public Enum TransactionMode
            LetAheadOrderInKDS = 1
        End Enum
    End Class

    ''' <summary>E-voucher setting of the shop.</summary>
    Public Class EVoucherSetting
        Public HasEVoucherFeature As Boolean
    End Class

    ''' <summary>Deposit sale mode setting: the deposit product and the product the deposit turns into.</summary>
    Public Class DepositSaleModeSetting
        Public DepositProductID As Integer
        Public DepositToProductID As Integer
    End Class

    ''' <summary>N-promotions that are turned into bonus products.</summary>
    Public Class ConvertNPromoToBonusProductSetting
        Public IsConvertData As Boolean
        Public ConvertNPromotionID As Integer() = New Integer() {}

        ''' <summary>True when this promotion price id is in ConvertNPromotionID.</summary>
        Public Function IsThisPromotionConvertToBonusProduct(ByVal promotionPriceID As Integer) As Boolean
            Return Array.IndexOf(ConvertNPromotionID, promotionPriceID) >= 0
        End Function
    End Class

    ''' <summary>
    ''' Links to outside systems (value-design cash card, BuzzeBee, iNetLoga). None is reachable here: the features
    ''' are off by default and the calls answer False with a message.
    ''' </summary>
    Public Class Link2OtherSystemSetting
        Public HasValueDesignCashCardFeature As Boolean
        Public HasBuzzeBeeFeature As Boolean
        Public HasiNetLogaFeature As Boolean

        ''' <summary>Removes top-up orders from the cash card system (not reachable: False).</summary>
        Public Function ValueDesign_DeleteTopupOrder(ByVal transID As Integer, ByVal computerID As Integer, ByVal topupOrderID As String, ByRef resultText As String) As Boolean
            resultText = "Cash card system is not reachable."
            Return False
        End Function

        ''' <summary>Tops up a cash card for a prepaid product (not reachable: False).</summary>
        Public Function ValueDesign_Topup(ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal orderID As Integer, ByVal dtPrepaidSetting As DataTable,
                                          ByVal amount As Decimal, ByVal salePrice As Decimal, ByRef resultText As String) As Boolean
            resultText = "Cash card system is not reachable."
            Return False
        End Function

        ''' <summary>Reference of a redeem-point discount from BuzzeBee (not reachable: False).</summary>
        Public Function BuzzeBee_GetReferenceFromRedeemPoint(ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal priceGroupID As Integer, ByRef referenceNo As String) As Boolean
            referenceNo = ""
            Return False
        End Function
    End Class

    ''' <summary>Loyalty-card link of the shop. The loyalty system is not reachable here: off by default, calls answer False.</summary>
    Public Class PTTPropertySetting
        Public HasLoyaltyFeature As Boolean

        ''' <summary>Reference from a loyalty card (not reachable: False).</summary>
        Public Function TELROMEXLoyalty_GetReferenceFromLoyaltyCard(ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal couponVoucherRow As DataRow, ByVal discountType As Integer,
                                                                   ByVal requireReferenceNo As Integer, ByRef referenceNo As String, ByRef noReference As Integer) As Boolean
            referenceNo = ""
            Return False
        End Function

        ''' <summary>Reference from a loyalty wallet (not reachable: False).</summary>
        Public Function TELROMEXLoyalty_GetReferenceFromTELROMEXWallet(ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal priceGroupID As Integer, ByVal couponVoucherRow As DataRow,
                                                                      ByVal discountType As Integer, ByVal requireReferenceNo As Integer, ByRef referenceNo As String) As Boolean
            referenceNo = ""
            Return False
        End Function
    End Class

End Namespace
