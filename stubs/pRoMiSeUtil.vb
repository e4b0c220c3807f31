' Small working replacement for the maker's general utility library pRoMiSeUtil (module pRoMiSeUtil.pRoMiSeUtil):
' SQL text escaping, MySQL date text, rounding and VAT arithmetic, DataTable helpers, sale-mode name prefixes,
' print-status and display helpers, and the constants the project reads from it. Database work goes through
' the caller's MySqlConnection. The head-office lookup is an outside service and answers as unreachable.
Imports System.Globalization
Imports MySql.Data.MySqlClient

Namespace pRoMiSeUtil
    Public Module pRoMiSeUtil

#Region "Constants"
        ''' <summary>Order status values kept in OrderDetailFront.OrderStatusID: a new line waits for the kitchen at 2 and is 1 once submitted; a submitted paid line holds 5.</summary>
        Public Enum OrderStatusType
            PrintJobOrder = 2
            AlreadyPrintJobOrder = 1
            PaidOrder = 5
            SaleClosed = 4
        End Enum

        ''' <summary>Order status values used by the order SQL (OrderStatusID); a paid line holds 5, as in OrderStatusType.</summary>
        Public Enum Order_Status
            Payed = 5
            Void = 3
        End Enum

        ''' <summary>Print status of an order line (OrderDetailFront.PrintStatus); GetPrintStatus gives 1 for a line waiting for the kitchen printer.</summary>
        Public Enum PrintStatusType
            Unprint = 0
            Printed = 2
        End Enum

        ''' <summary>Return type written for returned lines.</summary>
        Public Enum CancelOrderStatusID
            Returned = 1
        End Enum

        ''' <summary>Sale modes (SaleMode.SaleModeID); 1 is the normal sale mode.</summary>
        Public Enum SaleModeType
            SaleModeNormal = 1
        End Enum

        ''' <summary>Serving areas (OrderDetailFront.SubRoomID).</summary>
        Public Enum ServeAreaID
            MainArea = 0
        End Enum

        ''' <summary>Checker systems of the shop (shop property HasCheckerSystem).</summary>
        Public Enum UseChecker
            NotUse = 0
            UseNewFront = 1
            UseMoreFront = 2
            UseKDS = 3
        End Enum

        ''' <summary>Checker systems of the shop (shop property HasCheckerSystem).</summary>
        Public Enum ShopHasCheckerSystem
            HasKDS = 3
        End Enum

        ''' <summary>Answer kept for a yes/no question to the user (computer property PrintVoidOrderOption).</summary>
        Public Enum USEROPTION
            WaitingToAskFromUser = 0
            AlwaysYes = 1
            AlwaysNO = 2
        End Enum

        ''' <summary>VAT types of a product.</summary>
        Public Enum VATCalType
            IncludeVAT = 1
            ExcludeVAT = 2
            CalculateByAddVAT = 3
        End Enum

        ''' <summary>VAT type of one product inside a set (same numbers as VATCalType: 2 has VAT added).</summary>
        Public Enum VATType
            None = 0
            IncludeVAT = 1
            Has = 2
        End Enum

        ''' <summary>Products.ProductSet values of set products (parents as in POSControl.ENUM_PRODUCT_SET_TYPE).</summary>
        Public Enum ProductSet
            ProductType_ProductSetParent = 1
            ProductType_PackSet = 2
            ProductType_OptionSet = 3
            ProductType_MemberPackSet = 8
            ProductType_OptionProduct_NotInSet = 9
        End Enum

        ''' <summary>ProductSetType of an OrderProductSetLinkDetailFront row copied from a plain product link.</summary>
        Public Enum OrderProductSetType
            ProductLink = 1
        End Enum

        ''' <summary>Behaviour of a product inside a product set.</summary>
        Public Enum ProductSetBehavior
            ProductOption = 1
            ChildOptional = 2
            ExtraPrice = 3
            UpgradePriceNewPackage = 4
            Package = 5
            PackageChildFree = 6
            PackageChildInSet = 7
            PackageMember = 8
            PriceFlexible = 9
            PriceFlexibleExtraTime = 10
            PriceFlexibleNotStockTime = 11
        End Enum

        ''' <summary>Kinds of order-process rows written for bonus and returned promotion products.</summary>
        Public Enum OrderProcessType
            CreateBonusOrder_Cashier = 1
            CreateBonusOrder_Kitchen = 2
            RemoveVoidKitchenPromotionProduct = 3
            RemoveReturnKitchenPromotionProduct = 4
        End Enum

        ''' <summary>Modifier of promotion rows.</summary>
        Public Enum PromotionMember
            ActivateAddNewBonusProduct = 1
        End Enum

        ''' <summary>Amount types of N-price / N-promotion groups.</summary>
        Public Enum PromotionUseAmountType
            NPriceByPayment = 1
            NPromotionByPayment = 2
        End Enum

        ''' <summary>Authorize reason groups.</summary>
        Public Enum EnumAuthorizeDetail
            VoidOrderDetail = 1
        End Enum

        ''' <summary>Staff permissions.</summary>
        Public Enum EnumPermissionType
            Void_Order_Item = 1
        End Enum

        ''' <summary>Language page ids of screens.</summary>
        Public Enum ScreenEng
            GenericVoidBill = 7
        End Enum

        ''' <summary>Start-up parameters of the front program.</summary>
        Public Class POSExePara
            ''' <summary>Ways the front locks the sale mode when adding products.</summary>
            Public Enum LockAddSaleMode
                SALEMODE = 1
            End Enum
        End Class

        ''' <summary>Status constants of the older order tables.</summary>
        Public Class SIMConst
            ''' <summary>Order status values.</summary>
            Public Enum OrderStatusEnum
                ''' <summary>Not submitted yet (on the bill only).</summary>
                eNew = 2
                ePrinted = 1
                eChangeQty = 6
            End Enum

            ''' <summary>Product set types.</summary>
            Public Enum ProductSetTypeEnum
                eNone = 0
                ''' <summary>A free order linked to the buffet order of its transaction.</summary>
                eBuffet = -6
            End Enum

            ''' <summary>Transaction status values.</summary>
            Public Enum TransactionStatusEnum
                ePaid = 2
            End Enum
        End Class

        ''' <summary>Columns of SCDDiscount_OrderDetail; the front end fills it with the table's columns.</summary>
        Public dtSCDDiscountOrderDetailField As New DataTable
#End Region

#Region "SQL text"
        ''' <summary>Escapes a text for use inside a quoted SQL string ('...').</summary>
        Public Function ReplaceSuitableStringForSQL(ByVal inputText As String) As String
            If inputText Is Nothing Then Return ""
            Return inputText.Replace("\", "\\").Replace("'", "''")
        End Function

        ''' <summary>Date as quoted MySQL date text: 'yyyy-MM-dd'.</summary>
        Public Function FormatDateForMySQL(ByVal dateValue As Date) As String
            Return "'" & dateValue.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) & "'"
        End Function

        ''' <summary>Date and time as quoted MySQL text: 'yyyy-MM-dd HH:mm:ss'.</summary>
        Public Function FormatDateTimeForMySQL(ByVal dateValue As Date) As String
            Return "'" & dateValue.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) & "'"
        End Function

        ''' <summary>Date and time as JSON text (yyyy-MM-ddTHH:mm:ss).</summary>
        Public Function JSon_ReturnStringFromDateTime(ByVal dateValue As Date) As String
            Return dateValue.ToString("yyyy-MM-dd'T'HH:mm:ss", CultureInfo.InvariantCulture)
        End Function

        ''' <summary>Date for display with a format and a culture name (empty culture: the current one).</summary>
        Public Function FormatDateTimeForDisplay(ByVal dateValue As Date, ByVal formatString As String, ByVal cultureName As String) As String
            Dim culture As CultureInfo = CultureInfo.CurrentCulture
            If cultureName IsNot Nothing AndAlso cultureName <> "" Then culture = New CultureInfo(cultureName)
            Return dateValue.ToString(formatString, culture)
        End Function

        ''' <summary>A new GUID as text.</summary>
        Public Function CreateNewGUID() As String
            Return Guid.NewGuid().ToString()
        End Function
#End Region

#Region "Rounding and VAT"
        ''' <summary>
        ''' Rounds a price. roundType (POSTypeClass.RoundType): NoRound keeps it, Truncate cuts toward zero, any other
        ''' rounds half away from zero. roundTo picks the digits: the Baht kinds 0, OneDecimal 1, TwoDigit/RoundTo01 2,
        ''' the rest (NotRound, None, DoNotRound, DefaultRounding) the given noDigit.
        ''' </summary>
        Public Function RoundingPrice(ByVal price As Decimal, ByVal roundType As Integer, ByVal roundTo As Integer, ByVal noDigit As Integer) As Decimal
            If roundType = POSTypeClass.RoundType.NoRound Then Return price
            Dim digits As Integer
            Select Case roundTo
                Case POSTypeClass.RoundTo.Baht, POSTypeClass.RoundTo.POS_Roundto_Baht, POSTypeClass.RoundTo.RoundToBath
                    digits = 0
                Case POSTypeClass.RoundTo.OneDecimal
                    digits = 1
                Case POSTypeClass.RoundTo.TwoDigit, POSTypeClass.RoundTo.RoundTo01
                    digits = 2
                Case Else
                    digits = noDigit
            End Select
            If digits < 0 Then digits = 0
            If digits > 10 Then digits = 10
            If roundType = POSTypeClass.RoundType.Truncate Then
                Dim factor As Decimal = CDec(Math.Pow(10, digits))
                Return Decimal.Truncate(price * factor) / factor
            End If
            Return Math.Round(price, digits, MidpointRounding.AwayFromZero)
        End Function

        ''' <summary>Format string with the given number of decimals, e.g. 2 gives "0.00".</summary>
        Public Function GetDecimalPositionString(ByVal noDigit As Integer) As String
            If noDigit <= 0 Then Return "0"
            Return "0." & New String("0"c, noDigit)
        End Function

        ''' <summary>Price without VAT from a price that includes VAT, rounded to the given decimals.</summary>
        Public Function CalculateProductPriceExcludeVATWithDecimalPosition(ByVal priceIncludeVAT As Decimal, ByVal vatPercent As Decimal, ByVal noDigit As Integer) As Decimal
            Return Math.Round(priceIncludeVAT * 100 / (100 + vatPercent), Math.Max(noDigit, 0), MidpointRounding.AwayFromZero)
        End Function

        ''' <summary>VAT added on top of a price without VAT, rounded to the given decimals.</summary>
        Public Function CalculateProductVATWithDecimalPosition(ByVal priceExcludeVAT As Decimal, ByVal vatPercent As Decimal, ByVal noDigit As Integer) As Decimal
            Return Math.Round(priceExcludeVAT * vatPercent / 100, Math.Max(noDigit, 0), MidpointRounding.AwayFromZero)
        End Function

        ''' <summary>VAT held inside a price that includes VAT, rounded to the given decimals.</summary>
        Public Function CalculateVATFor4Digit(ByVal priceIncludeVAT As Decimal, ByVal vatPercent As Decimal, ByVal noDigit As Integer) As Decimal
            Return Math.Round(priceIncludeVAT * vatPercent / (100 + vatPercent), Math.Max(noDigit, 0), MidpointRounding.AwayFromZero)
        End Function

        ''' <summary>VAT held inside a price that includes VAT, rounded to the shop's rounding decimals.</summary>
        Public Function CalculateVATForRoundingDigit(ByVal priceIncludeVAT As Decimal, ByVal vatPercent As Decimal) As Decimal
            Return Math.Round(priceIncludeVAT * vatPercent / (100 + vatPercent), Math.Max(FrontUtil.clsUtilData.POSNoDigitForRoundingDecimal, 0), MidpointRounding.AwayFromZero)
        End Function
#End Region

#Region "DataTable and database helpers"
        ''' <summary>True when the table has a column of this name.</summary>
        Public Function HasFieldInDataTable(ByVal dtField As DataTable, ByVal fieldName As String) As Boolean
            If dtField Is Nothing Then Return False
            Return dtField.Columns.Contains(fieldName)
        End Function

        ''' <summary>True when the connection's database has a table of this name.</summary>
        Public Function IsTableExist(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal tableName As String) As Boolean
            Dim args As New POSMySQL.SqlArgs
            Return CInt(POSMySQL.SqlRun.Scalar(objCnn, Nothing, "SELECT COUNT(*) FROM information_schema.TABLES WHERE TABLE_SCHEMA = DATABASE() AND TABLE_NAME = " & args.Add(tableName), args)) > 0
        End Function

        ''' <summary>
        ''' Order lines of a deposit transaction (a completed transaction), in the shape of the current order list.
        ''' </summary>
        Public Function GetDepositOrderDetail(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer,
                                              ByVal langIDForProductName As Integer, ByVal langIDForProductNameIn2dScreen As Integer, ByVal dtProductField As DataTable,
                                              ByVal posComputerID As Integer) As DataTable
            Return POSDBSQLFront.POSManageTransaction.GetCurrentOrderDetailFromCompleteTransaction(dbUtil, objCnn, transID, transComID, "", posComputerID, False,
                                                                                                   langIDForProductName, langIDForProductNameIn2dScreen, dtProductField)
        End Function

        ''' <summary>
        ''' Reads the member's promotion packages from head office into the local tables. Head office is not
        ''' reachable from here, so isCanGetDataFromHQ comes back False.
        ''' </summary>
        Public Sub RetrieveMemberPromotionPackageHQSetAtLocal_UseMemberID(ByVal objCnn As MySqlConnection, ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal shopID As Integer,
                                                                         ByVal memberID As Integer, ByVal saleDate As Date, ByRef isCanGetDataFromHQ As Boolean)
            isCanGetDataFromHQ = False
        End Sub
#End Region

#Region "Product names and printing"
        ''' <summary>Adds the sale mode's prefix (column PrefixText by default) to a product name, before it when PositionPrefix is 0.</summary>
        Public Function GetProductNameBySaleMode(ByVal productName As String, ByVal saleMode As Integer, ByVal dtSaleMode As DataTable, ByVal prefixFieldName As String) As String
            If saleMode = SaleModeType.SaleModeNormal OrElse dtSaleMode Is Nothing Then Return productName
            If prefixFieldName = "" Then prefixFieldName = "PrefixText"
            For Each row As DataRow In dtSaleMode.Rows
                If Not IsDBNull(row("SaleModeID")) AndAlso CInt(row("SaleModeID")) = saleMode Then
                    Return AddPrefix(productName, row(prefixFieldName), row("PositionPrefix"))
                End If
            Next
            Return productName
        End Function

        ''' <summary>Adds each row's sale-mode prefix (prefix column, with PositionPrefix) to the name column.</summary>
        Public Sub SetProductNameBySaleMode(ByVal dtData As DataTable, ByVal productNameField As String, ByVal prefixField As String)
            If dtData Is Nothing OrElse Not dtData.Columns.Contains(productNameField) OrElse Not dtData.Columns.Contains(prefixField) Then Exit Sub
            Dim hasPosition As Boolean = dtData.Columns.Contains("PositionPrefix")
            For Each row As DataRow In dtData.Rows
                If IsDBNull(row(productNameField)) Then Continue For
                Dim position As Object = 0
                If hasPosition Then position = row("PositionPrefix")
                row(productNameField) = AddPrefix(CStr(row(productNameField)), row(prefixField), position)
            Next
        End Sub

        Private Function AddPrefix(ByVal productName As String, ByVal prefix As Object, ByVal position As Object) As String
            If IsDBNull(prefix) OrElse prefix Is Nothing OrElse CStr(prefix) = "" Then Return productName
            If IsDBNull(position) OrElse CInt(position) = 0 Then Return CStr(prefix) & productName
            Return productName & CStr(prefix)
        End Function

        ''' <summary>Print status of a new line: 1 (waits for the kitchen printer) when it has a printer and the computer prints to the kitchen, else 0.</summary>
        Public Function GetPrintStatus(ByVal printerID As Object, ByVal printToKitchen As Integer) As Integer
            If printToKitchen <> 1 OrElse printerID Is Nothing OrElse IsDBNull(printerID) Then Return 0
            Dim printers As String = Trim(CStr(printerID))
            If printers = "" OrElse printers = "0" Then Return 0
            Return 1
        End Function
#End Region

#Region "Screen helpers"
        ''' <summary>Types a key-pad key into a text box at the caret (a decimal point only once).</summary>
        Public Sub InsertKeyPadTextIntoTextBox(ByVal txtTarget As TextBox, ByVal keyText As String, Optional ByVal isDecimalPoint As Boolean = False)
            If txtTarget Is Nothing Then Exit Sub
            Dim startAt As Integer = txtTarget.SelectionStart
            Dim textBefore As String = txtTarget.Text.Substring(0, startAt)
            Dim textAfter As String = txtTarget.Text.Substring(startAt + txtTarget.SelectionLength)
            If isDecimalPoint AndAlso (textBefore & textAfter).Contains(keyText) Then Exit Sub
            txtTarget.Text = textBefore & keyText & textAfter
            txtTarget.SelectionStart = startAt + keyText.Length
            txtTarget.SelectionLength = 0
            txtTarget.Focus()
        End Sub

        ''' <summary>Colour from "R:G:B" text.</summary>
        Public Function ColorFromRegistry(ByVal colorText As String) As Color
            Dim parts() As String = colorText.Split(":"c)
            Return Color.FromArgb(CInt(parts(0)), CInt(parts(1)), CInt(parts(2)))
        End Function

        ''' <summary>The image scaled to the given size.</summary>
        Public Function ResizeImage(ByVal sourceImage As Image, ByVal newWidth As Integer, ByVal newHeight As Integer) As Image
            Return New Bitmap(sourceImage, Math.Max(newWidth, 1), Math.Max(newHeight, 1))
        End Function
#End Region

    End Module
End Namespace
