Imports pRoMiSeUtil.pRoMiSeUtil
Imports pRoMiSeProgramProperty.ProgramPropertyFunction
Imports POSTypeClass
Imports POSDBSQLFront
Imports FrontUtil

Public Class POSManageOrderModule

#Region "Constructor"
    ''' <summary>
    ''' The one piece of per-instance state, set by the constructor and never replaced. Every method
    ''' passes it on, so all work goes through the same database helper, connection and web-service
    ''' flag given at construction.
    ''' </summary>
    Dim clsVariable As ClassGlobalVariable

    ''' <summary>
    ''' Shortcut constructor that gives the same result as the three-argument overload with
    ''' isFromWebService set to False.
    ''' </summary>
    Public Sub New(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySql.Data.MySqlClient.MySqlConnection)
        clsVariable = New ClassGlobalVariable(dbUtil, conn, False)
    End Sub

    ''' <summary>
    ''' The web-service flag goes straight into ClassGlobalVariable, and only that class decides
    ''' what the flag changes.
    ''' </summary>
    Public Sub New(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySql.Data.MySqlClient.MySqlConnection, ByVal isFromWebService As Boolean)
        clsVariable = New ClassGlobalVariable(dbUtil, conn, isFromWebService)
    End Sub

#End Region

#Region "Sub Module Belong to Add Edit Delete Module"

#Region "Search Product"
    ''' <summary>
    ''' Looks up products by code for the current shop on the POS business date (formatted for
    ''' MySQL, not the wall clock), then turns the returned rows into searchList. It returns False
    ''' when that conversion fails or anything throws; an exception's full ToString, stack trace
    ''' included, becomes resultText.
    ''' </summary>
    Public Function SearchProductBarCode(ByVal searchBarCode As String, ByVal saleMode As Integer, ByVal isDisplayPrice As Boolean, ByRef searchList As List(Of Data_SearchProductDetail), ByRef resultText As String) As Boolean
        Dim dtResult As DataTable
        ' Both search methods send this same fixed list to the SQL layer, so editing it here
        ' changes only the barcode search.
        Dim displayParam As String = "0,1,2,3,4,5,6,7,8,9,10,11,12,13,17,18"

        Try
            ' isDisplayPrice goes to the query and to the list conversion below, so the price
            ' columns requested and the prices copied into searchList follow the same setting.
            dtResult = POSProductSQL.SearchProductByCode(clsVariable.POSDBUtil, clsVariable.POSConn, searchBarCode, clsUtilData.POSShopID, _
                                                         FormatDateForMySQL(clsUtilData.POSCurrentDate), isDisplayPrice, saleMode, displayParam, True)

            ' InsertSearchProductInToList may set its own message. Returning here keeps that
            ' message instead of reaching the resultText = "" below.
            If InsertSearchProductInToList(clsVariable, dtResult, isDisplayPrice, searchList, resultText) = False Then
                Return False
            End If

        Catch ex As Exception
            resultText = ex.ToString
            Return False
        End Try

        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Free-text search over code and name. The word is escaped first, and program property 54
    ''' controls the promotion-code options. Prices are never requested here: False is passed to
    ''' both the query and the list conversion, unlike the barcode search.
    ''' </summary>
    Public Function SearchProductFromCodeAndName(ByVal searchWord As String, ByVal saleMode As Integer, ByRef searchList As List(Of Data_SearchProductDetail), ByRef resultText As String) As Boolean
        ' Escapes the user's text before it reaches the SQL layer. searchWord is ByVal, so the
        ' caller's string is unchanged.
        searchWord = ReplaceSuitableStringForSQL(searchWord)

        Dim isUsePromotionCodeToSearchProduct As Boolean 'ใช้ VoucherCoupon Promotion Code in Search Product
        Dim promotionCodeFromText As String = ""
        Dim displayProductQuantity As Boolean

        'ใช้ VoucherCoupon Promotion Code in Search Product
        promotionCodeFromText = GetProgramPropertyTextValue(clsUtilData.POSProgramPropertyList, 54, "")
        ' Only a numeric value of exactly 1 turns promotion-code search on. Any other value,
        ' including the default 0 when the property is absent, leaves it off.
        If GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 54, 0) = 1 Then
            isUsePromotionCodeToSearchProduct = True
        Else
            isUsePromotionCodeToSearchProduct = False
        End If

        promotionCodeFromText = GetProgramPropertyTextValue(clsUtilData.POSProgramPropertyList, 54, "")
        displayProductQuantity = False
        ' The IsNumeric guard keeps CInt from throwing on free text. For example, text "1" sets
        ' displayProductQuantity to True, while "" or "abc" leave it False because IsNumeric
        ' rejects them before CInt runs.
        If IsNumeric(promotionCodeFromText) AndAlso CInt(promotionCodeFromText) = 1 Then
            displayProductQuantity = True
        End If
        '****************************

        Dim dtResult As DataTable
        '-------------------ALL keyword----------------------------------
        Dim displayParam As String = "0,1,2,3,4,5,6,7,8,9,10,11,12,13,17,18"

        Try
            ' promotionCodeFromText and both flags are passed on as computed above. The shop ID
            ' and POS date are the same as in the barcode search.
            dtResult = POSProductSQL.SearchProductByCodeAndName(clsVariable.POSDBUtil, clsVariable.POSConn, searchWord, clsUtilData.POSShopID, _
                                                                FormatDateForMySQL(clsUtilData.POSCurrentDate), False, saleMode, displayParam, promotionCodeFromText, isUsePromotionCodeToSearchProduct, displayProductQuantity)

            If InsertSearchProductInToList(clsVariable, dtResult, False, searchList, resultText) = False Then
                Return False
            End If
        Catch ex As Exception
            resultText = ex.ToString
            Return False
        End Try

        resultText = ""
        Return True
    End Function
#End Region

#Region "Order Data Table"
    ''' <summary>
    ''' Thin pass-through. dtOrder is ByRef, so the module function may fill the given table or
    ''' replace it.
    ''' </summary>
    Public Sub SetSeatAndOrderGroupNameInOrderDataTable(ByVal transID As Integer, ByVal transComID As Integer, ByRef dtOrder As DataTable)
        SetSeatAndOrderGroupNoForOrderDataTable(clsVariable, transID, transComID, dtOrder)
    End Sub

    ''' <summary>
    ''' Delegates to RefreshTransactionModule so the display name is built the same way as in
    ''' refreshed order lists.
    ''' </summary>
    Public Function GetDisplayProductNameFromOrderDataTable(ByVal rOrder As DataRow) As String
        Return RefreshTransactionModule.GetDisplayProductNameFromOrderDataTable(clsVariable, rOrder)
    End Function
#End Region

#Region "Add Order Product Process"
    ''' <summary>
    ''' Adds one product chosen on the order screen. In order, it localizes the name, validates the
    ''' product, may ask for an amount, checks that the product belongs to the sale mode, and then
    ''' branches on productSetType. Most types end in AddNormalProduct. Size products (2) recurse
    ''' with the chosen size, flexible groups (6, 7) use their own add path, and type 14 is
    ''' rejected. Cancels return True with resultText empty, so callers can tell a cancel from a
    ''' failure, which returns False with text.
    ''' </summary>
    Public Function AddNewProductProcess(ByVal currentSplitNo As Integer, ByVal seatID As Integer, ByVal orderGroupNo As Integer, ByVal saleMode As Integer, _
                                          ByVal productSetType As Integer, ByVal productID As Integer, ByVal productCode As String, ByVal productName As String, _
                                          ByVal productNameForDisplayDevice As String, ByVal VATType As Integer, ByVal Amount As Decimal, ByVal DurationTime As Integer,
                                         ByVal hasServiceCharge As Integer, ByVal printerID As String, ByVal isOutOfStock As Integer, ByVal productEnableExpireTime As ProductEnableExpireForAdd_Data,
                                         ByVal isCalculateSummary As Boolean, ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean

        ' When the front switches product names, the name is replaced by the one for the current
        ' language. All later checks and rows then use that name.
        If clsUtilData.POSSwitchProductNameInFront = True Then
            productName = clsUtilData.GetProductNameBaseOnCurrentLanguageID(clsVariable.POSDBUtil, clsVariable.POSConn, 2, productID, productName)
        End If

        ' Validation runs before any dialog opens, so a product rejected here never prompts the
        ' user. The check receives the transaction IDs, the out-of-stock flag and the expiry
        ' settings, and supplies its own resultText.
        If CheckValidForAddProduct(clsVariable, transDetail.TransactionID, transDetail.ComputerID, productID, productName, productSetType, isOutOfStock, productEnableExpireTime, resultText) = False Then
            Return False
        End If
        ' Becomes True only in the set-type-5 branch when program property 112 is nonzero. It is
        ' passed to every AddNormalProduct call below.
        Dim isAddMainAmountProductOne As Boolean = False

        ' Cleared here so that every early "Return True" below leaves an empty resultText, which
        ' marks a cancel rather than a failure.
        resultText = ""
        Dim isAddingHaveSuccess As Boolean

        ' The base* values describe the row actually written. They copy the incoming product,
        ' except that types 5 and 15 force the stored set type to 0.
        Dim baseMainProductID As Integer
        Dim baseMainProductCode As String = ""
        Dim baseMainProductName As String = ""
        Dim baseMainProductNameForDisplayDevice As String = ""
        Dim baseMainProductSetType As Integer
        Dim dtProductQty As DataTable

        ' Only when POSFrontProgramFor is 1, and only for set types 0 and 1, a configured
        ' amount-button list can override Amount. With no buttons configured, Amount stays as
        ' passed in.
        If clsUtilData.POSFrontProgramFor = 1 Then
            Select Case productSetType
                Case 0, 1

                    Dim dtAddAmountButton As DataTable
                    dtAddAmountButton = POSOrderMySQL.ProductionProgram_GetProductAddAmountButton(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID, productID)
                    If dtAddAmountButton.Rows.Count <> 0 Then
                        Dim fAddAmount As New frmProductAmountButton(clsVariable, dtAddAmountButton)
                        fAddAmount.ShowDialog()
                        ' A selection of 0 ends the add with True and an empty resultText, the
                        ' same outcome as a cancel. Any other selection replaces Amount for the
                        ' rest of the method.
                        If fAddAmount.SelectAddAmount = 0 Then
                            Return True
                        Else
                            Amount = fAddAmount.SelectAddAmount
                        End If
                    End If
            End Select
        End If

        ' A zero amount adds nothing and counts as success. Only exactly 0 is caught here; other
        ' values carry on.
        If Amount = 0 Then
            Return True
        End If
        ' A non-numeric printer ID such as "" or "A1" becomes "0", so later numeric use of
        ' printerID cannot fail.
        If IsNumeric(printerID) = False Then
            printerID = "0"
        End If

        ' The product must be listed for this sale mode. An empty result stops the add with a
        ' localized message and False before any row is written.
        dtProductQty = POSOrderMySQL.ListProductIDFromSaleMode(clsVariable.POSDBUtil, clsVariable.POSConn, saleMode, productID)

        If dtProductQty.Rows.Count() = 0 Then
            resultText = POSLanguageFunction.GetLanguageText(5, 40, "ไม่สามารถเพิ่มสินค้าได้เนื่องจากสินค้าไม่ได้กำหนดให้มีใน Sale Mode นี้")
            Return False
        End If

        ' Non-split transactions always use split number -1, whatever the caller passed. The
        ' recursive size call then receives -1 as well.
        If transDetail.IsSplitTransaction = False Then
            currentSplitNo = -1
        End If

        ' The rounding type comes from the incoming set type. For a size product (2) the recursive
        ' call looks it up again for the chosen size's own type.
        Dim newTotalPriceRoundingType As Integer = POSOrderMySQL.GetTotalPriceRoundingTypeByProductType(clsVariable.POSDBUtil, clsVariable.POSConn, productSetType)
        Dim amountSelected As Decimal = Amount
        ' The combined service-charge value, not the raw product flag, is what every add call
        ' below receives.
        Dim hasServiceChargeSelected As Integer = SaleModeHasServiceCharge(saleMode, hasServiceCharge)

        Select Case productSetType
            Case 1
                baseMainProductID = productID
                baseMainProductName = productName
                baseMainProductNameForDisplayDevice = productNameForDisplayDevice
                baseMainProductCode = productCode
                baseMainProductSetType = productSetType

            Case 2

                ' Size selection: the form gets the parent product and sale mode, and
                ' SelectProductID = -1 is treated as a cancel that returns True.
                Dim fAddProductSize As New frmAddProductSize(clsVariable)
                fAddProductSize.FromProductID = productID
                fAddProductSize.FromSaleMode = saleMode
                fAddProductSize.ShowDialog()

                If fAddProductSize.SelectProductID = -1 Then
                    Return True
                Else

                    ' Recursion re-runs the whole process for the chosen size. Name switching,
                    ' validation, the sale-mode check and the type switch all apply to the new
                    ' product. The original Amount is passed, and if the chosen item is itself
                    ' type 2 the size form opens again.
                    Return AddNewProductProcess(currentSplitNo, seatID, orderGroupNo, saleMode, fAddProductSize.SelectProductSetType, fAddProductSize.SelectProductID, fAddProductSize.SelectProductCode, fAddProductSize.SelectProductName,
                                             fAddProductSize.SelectProductNameForDisplayDevice, fAddProductSize.SelectProductVATType, Amount, fAddProductSize.SelectProductDurationTime,
                                         fAddProductSize.SelectProductHasServiceCharge, fAddProductSize.SelectProductPrinterID, fAddProductSize.SelectIsOutOfStock, fAddProductSize.SelectProductEnableExpireTime, isCalculateSummary, transDetail, resultText)
                End If


            Case 3, 4

            Case 5
                Dim productAmount As Decimal

                ' The amount dialog for amount-based products (type 5). False with an empty
                ' resultText is treated as a cancel (True); False with text is a failure.
                If GetProductAmountForAmountedProductType(clsVariable, productID, productCode, productName, productAmount, resultText) = False Then
                    If resultText = "" Then
                        Return True
                    End If
                    Return False
                End If
                'assign value 2 variable
                baseMainProductID = productID
                baseMainProductName = productName
                baseMainProductNameForDisplayDevice = productNameForDisplayDevice
                baseMainProductCode = productCode
                ' Stored as set type 0, and the measured amount replaces the amount passed in. For
                ' example, Amount 1 with a dialog result of 0.75 writes one row of 0.75.
                baseMainProductSetType = 0

                ''set Amount ใหม่
                amountSelected = productAmount

                ''set IsAddMainAmountProductOne
                If GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 112, 0) <> 0 Then
                    isAddMainAmountProductOne = True
                End If


            Case 6, 7
                ' Flexible groups (types 6 and 7) are added by their own routine and never reach
                ' AddNormalProduct. This case always returns from inside the Select.
                isAddingHaveSuccess = AddGroupOfFlexibleProduct(clsVariable, currentSplitNo, seatID, orderGroupNo, saleMode, productID, productCode,
                                                                productName, productNameForDisplayDevice, VATType, amountSelected, productSetType, hasServiceChargeSelected,
                                                                printerID, newTotalPriceRoundingType, isCalculateSummary, transDetail, resultText)

                ' Auto-submit requires all four: shop HasBuffetFeature nonzero, a successful add,
                ' computer PrintToKitchen nonzero, and a buffet product. Because AndAlso binds
                ' looser than And, the IsBuffetProduct query runs only when the first three are
                ' already true.
                If clsUtilData.POSShopProperty.Item("HasBuffetFeature") <> 0 _
                    And isAddingHaveSuccess = True _
                    And clsUtilData.POSComputerProperty.Item("PrintToKitchen") <> 0 AndAlso POSOrderMySQL.IsBuffetProduct(clsVariable.POSDBUtil, clsVariable.POSConn, productID) = True Then

                    'if Buffet auto submit when add order
                    Return SubmitAndPrintProduct(True, clsUtilData.POSStaffData, True, transDetail, resultText)

                Else
                    ' A False result with no message is turned into True, so a cancelled flexible
                    ' dialog is reported like the other cancels in this method.
                    If isAddingHaveSuccess = False _
                        And resultText = "" Then 'if result is False and resultText = "" mean user cancel Dialog
                        isAddingHaveSuccess = True
                    End If
                    Return isAddingHaveSuccess 'return starting fail
                End If

            Case 14
                ' Type 14 is refused with a fixed English message rather than a localized one.
                resultText = "Invalid ProductType"
                Return False

            Case 15
                ' Type 15 keeps the incoming product details but is written with set type 0.
                baseMainProductID = productID
                baseMainProductName = productName
                baseMainProductNameForDisplayDevice = productNameForDisplayDevice
                baseMainProductCode = productCode
                baseMainProductSetType = 0
            Case Else
                baseMainProductID = productID
                baseMainProductName = productName
                baseMainProductNameForDisplayDevice = productNameForDisplayDevice
                baseMainProductCode = productCode
                baseMainProductSetType = productSetType

        End Select


        ' Any setting other than 1 writes a single row carrying the whole amountSelected. Setting
        ' 1 splits the quantity into rows of 1, except for amount-based products.
        If clsUtilData.POSAmountWhenAddOrderType <> 1 Then
            Return AddNormalProduct(clsVariable, currentSplitNo, seatID, orderGroupNo, saleMode, baseMainProductID, baseMainProductCode,
                                    baseMainProductName, baseMainProductNameForDisplayDevice, VATType, amountSelected, baseMainProductSetType,
                                    hasServiceChargeSelected, printerID, newTotalPriceRoundingType, isCalculateSummary, isAddMainAmountProductOne, transDetail, resultText)
        Else
            ' Amount-based products (type 5) stay one row even under the split setting, because
            ' their amount is a measured quantity.
            If productSetType = 5 Then
                Return AddNormalProduct(clsVariable, currentSplitNo, seatID, orderGroupNo, saleMode, baseMainProductID, baseMainProductCode,
                                        baseMainProductName, baseMainProductNameForDisplayDevice, VATType, amountSelected, baseMainProductSetType,
                                        hasServiceChargeSelected, printerID, newTotalPriceRoundingType, isCalculateSummary, isAddMainAmountProductOne, transDetail, resultText)
            End If
            ' CInt rounds half to even, so amount 3 gives i = 0..2 (three rows), 2.5 gives
            ' CInt(1.5) = 2 (three rows) and 2.4 gives CInt(1.4) = 1 (two rows). The loop stops at
            ' the first failed row, and rows added before that are not removed here.
            For i As Integer = 0 To CInt(amountSelected - 1)
                If AddNormalProduct(clsVariable, currentSplitNo, seatID, orderGroupNo, saleMode, baseMainProductID, baseMainProductCode,
                                    baseMainProductName, baseMainProductNameForDisplayDevice, VATType, 1, baseMainProductSetType,
                                    hasServiceChargeSelected, printerID, newTotalPriceRoundingType, isCalculateSummary, isAddMainAmountProductOne, transDetail, resultText) = False Then
                    Return False
                End If
            Next
        End If

        Return True
    End Function

#Region "Invoice"
    ''' <summary>
    ''' Adds an invoice line at an explicit invoicePrice through AddInvoiceDetailProductForCAC.
    ''' Unlike AddNewProductProcess, it skips validation, dialogs and the sale-mode membership
    ''' check, and it takes the sale mode from transDetail.
    ''' </summary>
    Public Function CAC_AddInvoiceOrder(ByVal productID As Integer, ByVal productCode As String, ByVal productName As String,
                                        ByVal productNameForDisplayDevice As String, ByVal VATType As Integer,
                                        ByVal amount As Decimal, ByVal invoicePrice As Decimal,
                                            ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        If clsUtilData.POSSwitchProductNameInFront = True Then
            productName = clsUtilData.GetProductNameBaseOnCurrentLanguageID(clsVariable.POSDBUtil, clsVariable.POSConn, 2, productID, productName)
        End If

        resultText = ""

        ' Rounding always uses the set-type-0 lookup, whatever product is being invoiced.
        Dim newTotalPriceRoundingType As Integer = POSOrderMySQL.GetTotalPriceRoundingTypeByProductType(clsVariable.POSDBUtil, clsVariable.POSConn, 0)
        Dim amountSelected As Decimal = amount

        Dim productIDSelected As Integer = productID
        Dim productNameSelected As String = productName
        Dim productNameForDisplayDeviceSelected As String = productNameForDisplayDevice
        Dim productCodeSelected As String = productCode

        Return AddInvoiceDetailProductForCAC(clsVariable, productIDSelected, productCodeSelected, productNameSelected, productNameForDisplayDeviceSelected,
                                      VATType, amountSelected, invoicePrice, transDetail.SaleMode,
                                      newTotalPriceRoundingType, transDetail, resultText)
    End Function
#End Region

#Region "Deposit"

    ''' <summary>
    ''' Replaces the transaction's deposit line. Every existing row of the configured deposit
    ''' product is deleted first, then one new row is written at depositPrice. The deletes touch
    ''' only the database; transDetail.OrderList is read but not changed in this loop.
    ''' </summary>
    Public Function Deposit_AddDepositProductOrder(ByVal amount As Decimal, ByVal depositPrice As Decimal, ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        For Each orderData As Data_OrderDetail In transDetail.OrderList
            If orderData.iProductID = clsUtilData.DepositSaleMode_ConfigSetting.DepositProductID Then
                ' Each matching row is deleted in its own Serializable transaction. One row
                ' failing rolls back only that row and does not stop the loop or the add below.
                Dim mySqlTrans As MySql.Data.MySqlClient.MySqlTransaction = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
                Try
                    POSOrderMySQL.DeleteOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, mySqlTrans, orderData.iOrderID, transDetail.TransactionID, transDetail.ComputerID)
                    mySqlTrans.Commit()
                Catch ex As Exception
                    mySqlTrans.Rollback()
                    Dim insertString As String = "Delete Deposit Product Failed at Deposit_AddDepositProductOrder Function. : " & ex.ToString
                    ' A failed delete is only logged through InsertErrorDetail. The caller still
                    ' gets the outcome of the add below, so it is not told about the failure.
                    POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, insertString)
                End Try
            End If
        Next

        Dim dtProduct As DataTable
        ' Name and code come from the configured deposit product's record. If no record is found,
        ' empty strings are written. VAT type is 1 in both branches.
        dtProduct = POSProductSQL.GetProductDetail(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.DepositSaleMode_ConfigSetting.DepositProductID)

        resultText = ""

        Dim newTotalPriceRoundingType As Integer = POSOrderMySQL.GetTotalPriceRoundingTypeByProductType(clsVariable.POSDBUtil, clsVariable.POSConn, 0)
        Dim amountSelected As Decimal = amount

        Dim productIDSelected As Integer = clsUtilData.DepositSaleMode_ConfigSetting.DepositProductID
        Dim productNameSelected As String
        Dim productNameForDisplayDeviceSelected As String
        Dim productCodeSelected As String
        Dim VATTypeSelected As Integer

        If dtProduct.Rows.Count = 0 Then
            productNameSelected = ""
            productNameForDisplayDeviceSelected = ""
            productCodeSelected = ""
            VATTypeSelected = 1
        Else
            productNameSelected = dtProduct.Rows(0).Item("ProductName")
            ' ProductName fills both the name and the display-device name, because this query
            ' result supplies no separate display name.
            productNameForDisplayDeviceSelected = dtProduct.Rows(0).Item("ProductName")
            productCodeSelected = dtProduct.Rows(0).Item("ProductCode")
            VATTypeSelected = 1
        End If

        Return AddInvoiceDetailProductForCAC(clsVariable, productIDSelected, productCodeSelected, productNameSelected, productNameForDisplayDeviceSelected, _
                                      VATTypeSelected, amountSelected, depositPrice, transDetail.SaleMode, _
                                      newTotalPriceRoundingType, transDetail, resultText)
    End Function

    ''' <summary>
    ''' With a positive currentDepositToOrderID, that existing row is updated in place. Otherwise a
    ''' new row for the configured deposit-to product is added. Both branches store the deposit as a
    ''' negative price, so an alreadyDepositPrice of 500 is written as -500.
    ''' </summary>
    Public Function Deposit_AddOrUpdateDepositToProductOrder(ByVal currentDepositToOrderID As Integer, ByVal amount As Decimal, ByVal alreadyDepositPrice As Decimal, ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        If currentDepositToOrderID > 0 Then 'Update Product
            ' Uses the server's clock, not the terminal's, so timestamps agree across computers.
            Dim nowDateForMySQL As String = FormatDateTimeForMySQL(POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))
            Dim mySqlTrans As MySql.Data.MySqlClient.MySqlTransaction = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
            Try
                ' The row is set to amount 1 with the negated price; the amount argument is not
                ' used on this branch.
                POSOrderMySQL.UpdateDepositToProductOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, mySqlTrans, transDetail.TransactionID, transDetail.ComputerID, currentDepositToOrderID, 1, Decimal.Negate(alreadyDepositPrice), nowDateForMySQL)
                mySqlTrans.Commit()
            Catch ex As Exception
                mySqlTrans.Rollback()
                resultText = ex.ToString
                Return False
            End Try

            ' The summary is recomputed here because this branch writes directly and does not go
            ' through the add routine used by the other branch.
            transDetail.TransactionSummary = CalculateAndDisplayTransactionSummaryForTransaction(clsVariable, transDetail, True)

            resultText = ""
            Return True
        Else
            Dim dtProduct As DataTable
            ' Same name, code and VAT rules as in Deposit_AddDepositProductOrder, but looked up by
            ' the deposit-to product ID.
            dtProduct = POSProductSQL.GetProductDetail(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.DepositSaleMode_ConfigSetting.DepositToProductID)

            resultText = ""

            Dim newTotalPriceRoundingType As Integer = POSOrderMySQL.GetTotalPriceRoundingTypeByProductType(clsVariable.POSDBUtil, clsVariable.POSConn, 0)
            Dim amountSelected As Decimal = amount

            Dim productIDSelected As Integer = clsUtilData.DepositSaleMode_ConfigSetting.DepositToProductID
            Dim productNameSelected As String
            Dim productNameForDisplayDeviceSelected As String
            Dim productCodeSelected As String
            Dim VATTypeSelected As Integer

            If dtProduct.Rows.Count = 0 Then
                productNameSelected = ""
                productNameForDisplayDeviceSelected = ""
                productCodeSelected = ""
                VATTypeSelected = 1
            Else
                productNameSelected = dtProduct.Rows(0).Item("ProductName")
                productNameForDisplayDeviceSelected = dtProduct.Rows(0).Item("ProductName")
                productCodeSelected = dtProduct.Rows(0).Item("ProductCode")
                VATTypeSelected = 1
            End If

            Return AddInvoiceDetailProductForCAC(clsVariable, productIDSelected, productCodeSelected, productNameSelected, productNameForDisplayDeviceSelected,
                                          VATTypeSelected, amountSelected, Decimal.Negate(alreadyDepositPrice), transDetail.SaleMode,
                                          newTotalPriceRoundingType, transDetail, resultText)

        End If
    End Function

#End Region

    ''' <summary>
    ''' Normalizes the split number the same way as AddNewProductProcess (-1 when not split), then
    ''' leaves the rest to AddOtherProduct.
    ''' </summary>
    Public Function AddOtherProductInTransaction(ByVal currentSplitNo As Integer, ByVal seatID As Integer, ByVal orderGroupNo As Integer, ByVal saleMode As Integer, ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        If transDetail.IsSplitTransaction = False Then
            currentSplitNo = -1
        End If
        Return AddOtherProduct(clsVariable, currentSplitNo, seatID, orderGroupNo, saleMode, transDetail, resultText)
    End Function


#End Region

#Region "Comment"

    ''' <summary>
    ''' Writes a set of comments and free text onto one order. Existing comment rows are gathered
    ''' first and passed along, priced plain comments are zeroed, and the comment rows and free text
    ''' are stored in one transaction. The KDS copy is updated where configured, and finally the
    ''' order list is refreshed.
    ''' </summary>
    Public Function AddCommentToOrder(ByVal orderDataForAddComment As Data_OrderDetail,
                                      ByVal commentList As List(Of Data_CommentForOrder), ByVal commentText As String,
                                      ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean

        ' Existing comment rows of this order are collected so AddCommentListIntoDB receives them
        ' as rows it must keep.
        Dim dtCommentOrderDetailID As DataTable = POSOrderMySQL.GetCommentIDForOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, orderDataForAddComment.iOrderID)
        Dim noNeedToDeleteOrderDetailID() As Integer = {}
        For row As Integer = 0 To dtCommentOrderDetailID.Rows.Count - 1
            ' Grows the array by one slot per row, so three existing comment rows give a length of
            ' 3.
            ReDim Preserve noNeedToDeleteOrderDetailID(noNeedToDeleteOrderDetailID.Length)
            noNeedToDeleteOrderDetailID(noNeedToDeleteOrderDetailID.Length - 1) = CInt(dtCommentOrderDetailID.Rows(row).Item("OrderDetailID"))
        Next
        ' Comment rows use the rounding type looked up for set type 15.
        Dim newTotalPriceRoundingType As Integer = POSOrderMySQL.GetTotalPriceRoundingTypeByProductType(clsVariable.POSDBUtil, clsVariable.POSConn, 15)

        Dim orderCommentList As List(Of OrderCommentDetail_Data)

        Dim addCommentOrderStatus As Integer

        ' For interfaces 1 to 3, comment rows get order status 2 when PrintToKitchen is 1 and 1
        ' otherwise. Any other interface leaves it at 0.
        Select Case clsUtilData.POSCurrentInterface
            Case 2
                If clsUtilData.POSComputerProperty.Item("PrintToKitchen") = 1 Then
                    addCommentOrderStatus = 2
                Else
                    addCommentOrderStatus = 1
                End If


            Case 1, 3

                If clsUtilData.POSComputerProperty.Item("PrintToKitchen") = 1 Then
                    addCommentOrderStatus = 2
                Else
                    addCommentOrderStatus = 1
                End If
        End Select

        ' Comments added here always carry print status 0.
        Dim addCommentPrintStatus As Integer = 0

        Dim nowDateForMySQL As String = FormatDateTimeForMySQL(POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))

        ' The conversion uses the order's own sale mode rather than the transaction's, so comment
        ' prices follow the order they belong to.
        orderCommentList = ConvertCommentForOrderListToOrderCommentDetailList(clsVariable, transDetail, orderDataForAddComment.iSaleMode, commentList)

        'Check Comment With no Price Again
        For Each commentDetail As OrderCommentDetail_Data In orderCommentList
            ' Type-14 comments must be free. Any nonzero Price or RetailPrice is logged together
            ' with the comment, transaction and order IDs, and then set to 0.
            Select Case commentDetail.CommentType
                Case 14
                    If commentDetail.Price <> 0 Or commentDetail.RetailPrice <> 0 Then
                        Dim errorString As String = "Normal Comment has Price : CommentID = " & commentDetail.CommentID & ", CommentName = " & commentDetail.CommentName _
                                                         & ", TransactionID = " & transDetail.TransactionID & ", ComputerID = " & transDetail.ComputerID & ", OrderID = " & orderDataForAddComment.iOrderID

                        POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, errorString)
                        commentDetail.RetailPrice = 0
                        commentDetail.Price = 0
                    End If
            End Select
        Next


        ' The comment rows and the free-text update share one transaction, so either both are
        ' stored or neither is.
        Dim mySqlTrans As MySql.Data.MySqlClient.MySqlTransaction = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
        Try

            AddCommentListIntoDB(clsVariable, mySqlTrans, transDetail, orderDataForAddComment.iOrderID, orderDataForAddComment.iSeatID, orderDataForAddComment.iGroupNo,
                                              orderDataForAddComment.iSaleMode, addCommentOrderStatus, addCommentPrintStatus, newTotalPriceRoundingType, nowDateForMySQL, noNeedToDeleteOrderDetailID, orderCommentList)

            POSOrderMySQL.UpdateOrderComment(clsVariable.POSDBUtil, clsVariable.POSConn, mySqlTrans, orderDataForAddComment.iOrderID, transDetail.TransactionID, transDetail.ComputerID, commentText)

            mySqlTrans.Commit()
        Catch ex As Exception
            mySqlTrans.Rollback()
            resultText = "Error :" & ex.ToString
            Return False
        End Try


        Dim isHaveCommentProductWasUsedInKDS As Boolean = False
        ' The KDS copy is updated only when the checker system is 3, PrintToKitchen is not 1, and
        ' the transaction's sale mode has a row with InsertKDSWhenAddOrder = 1. That test uses the
        ' transaction's sale mode, while the comments above used the order's.
        If clsUtilData.POSShopProperty.Item("HasCheckerSystem") = 3 And clsUtilData.POSComputerProperty.Item("PrintToKitchen") <> 1 Then

            For i As Integer = 0 To clsUtilData.POSKDSSaleModeProperty.Rows.Count - 1
                If transDetail.SaleMode = clsUtilData.POSKDSSaleModeProperty.Rows(i).Item("SaleMode") _
                    And clsUtilData.POSKDSSaleModeProperty.Rows(i).Item("InsertKDSWhenAddOrder") = 1 Then
                    isHaveCommentProductWasUsedInKDS = True
                    Exit For
                End If
            Next
            If isHaveCommentProductWasUsedInKDS = True Then
                ' Despite its name, the array holds comment names, with the free text appended
                ' last when it is not empty. For example, two comments plus text give three
                ' entries.
                Dim arrayCommentID() As String = {}
                For Each commentDetail As OrderCommentDetail_Data In orderCommentList
                    ReDim Preserve arrayCommentID(arrayCommentID.Length)
                    arrayCommentID(arrayCommentID.Length - 1) = commentDetail.CommentName
                Next
                If commentText <> "" Then
                    ReDim Preserve arrayCommentID(arrayCommentID.Length)
                    arrayCommentID(arrayCommentID.Length - 1) = commentText
                End If

                ' Runs after the commit and outside any transaction, so a KDS failure here cannot
                ' undo the stored comments.
                POSOrderProcessSQL.POSOrderProcessSQL.KDS_UpdateOrderCommentInKDSOrderProcessDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, orderDataForAddComment.iOrderID, arrayCommentID)
            End If
        End If

        ' The refresh comes after the commit so the in-memory list shows the new rows. It is never
        ' reached when the transaction fails.
        RefreshOrderList(clsVariable, False, False, transDetail)
        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Reconciles the transaction-level comments with the requested list. A stored row matches a
    ''' request when ProductID equals iCommentID and OrderStatusID equals iCommentOrderStatus.
    ''' Matched requests are left untouched, unmatched stored rows are deleted, and the leftover
    ''' requests are inserted. For example, stored A(1) and B(1) against requested A(1) and C give B
    ''' deleted, C inserted and A kept.
    ''' </summary>
    Public Function AddTransactionComment(ByVal addTransactionCommentList As List(Of Data_CommentForOrder), ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean

        Dim dtCommentID As DataTable = POSOrderMySQL.GetCommentIDForOrderTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID)
        Dim newTotalPriceRoundingType As Integer = POSOrderMySQL.GetTotalPriceRoundingTypeByProductType(clsVariable.POSDBUtil, clsVariable.POSConn, 16)
        Dim deleteOrderID() As Integer = {}
        Dim isFindCommentID As Boolean
        Dim row As Integer
        Dim i As Integer
        Dim data As Data_CommentForOrder
        For row = 0 To dtCommentID.Rows.Count - 1
            isFindCommentID = False

            For i = 0 To addTransactionCommentList.Count - 1
                data = addTransactionCommentList(i)
                ' Each stored row consumes at most one request, so two identical requests need two
                ' stored rows to be treated as already present.
                If data.iCommentID = dtCommentID.Rows(row).Item("ProductID") And _
                        data.iCommentOrderStatus = dtCommentID.Rows(row).Item("OrderStatusID") Then
                    isFindCommentID = True
                    ' The caller's list loses its matched entries, because List(Of T) is passed as
                    ' a reference even ByVal. After the call it holds only the comments that were
                    ' inserted.
                    addTransactionCommentList.RemoveAt(i)
                    i -= 1
                    Exit For
                End If
            Next

            If isFindCommentID = False Then
                ReDim Preserve deleteOrderID(deleteOrderID.Length)
                deleteOrderID(deleteOrderID.Length - 1) = CInt(dtCommentID.Rows(row).Item("OrderDetailID"))
            End If
        Next

        Dim addCommentOrderStatus As Integer

        ' Same status rule as in AddCommentToOrder: interfaces 1 to 3 get 2 when PrintToKitchen is
        ' 1, and 1 otherwise. Other interfaces leave 0.
        Select Case clsUtilData.POSCurrentInterface
            Case 2
                If clsUtilData.POSComputerProperty.Item("PrintToKitchen") = 1 Then
                    addCommentOrderStatus = 2
                Else
                    addCommentOrderStatus = 1
                End If


            Case 1, 3

                If clsUtilData.POSComputerProperty.Item("PrintToKitchen") = 1 Then
                    addCommentOrderStatus = 2
                Else
                    addCommentOrderStatus = 1
                End If
        End Select

        Dim addCommentLinkStatus As Integer

        Dim orderCommentList As List(Of OrderCommentDetail_Data)

        Dim addNewOrderID As Integer

        ' Transaction comments are priced with the transaction's sale mode, unlike order comments,
        ' which use the order's.
        orderCommentList = ConvertCommentForOrderListToOrderCommentDetailList(clsVariable, transDetail, transDetail.SaleMode, addTransactionCommentList)
        ' Server time shared by every row inserted in this call.
        Dim nowDateForMySQL As String = FormatDateTimeForMySQL(POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))

        Dim mySqlTrans As MySql.Data.MySqlClient.MySqlTransaction = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)

        Try
            ' The deletes run only when at least one stored row went unmatched.
            If deleteOrderID.Length > 0 Then
                POSOrderMySQL.DeleteOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, mySqlTrans, deleteOrderID, transDetail.TransactionID, transDetail.ComputerID)
                ' Only the links of the deleted rows go; the kept comments keep theirs.
                POSOrderMySQL.DeleteOrderInCommentLink(clsVariable.POSDBUtil, clsVariable.POSConn, mySqlTrans, String.Join(", ", deleteOrderID), transDetail.TransactionID, transDetail.ComputerID)
            End If
            For Each commentDetail As OrderCommentDetail_Data In orderCommentList
                ' Each comment's link status comes from its own printer ID combined with the
                ' computer's PrintToKitchen setting.
                addCommentLinkStatus = GetPrintStatus(commentDetail.PrinterID, CInt(clsUtilData.POSComputerProperty.Item("PrintToKitchen")))

                ' The new order ID is taken inside the same Serializable transaction that inserts
                ' the row, so each ID and its row are committed together.
                addNewOrderID = POSManageTransaction.GetNewOrderID(clsVariable.POSDBUtil, clsVariable.POSConn, mySqlTrans, transDetail.TransactionID, transDetail.ComputerID)

                ' The transaction-level row stores the comment's prices, VAT type, promotion IDs,
                ' the status chosen above, and the current staff and computer.
                POSOrderMySQL.AddNewOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, mySqlTrans, addNewOrderID, transDetail.TransactionID, transDetail.ComputerID, commentDetail.CommentID, CDbl(commentDetail.Amount), commentDetail.RetailPrice,
                                commentDetail.Price, 0, 0, "", commentDetail.VATType, commentDetail.PromotionID, commentDetail.PromotionNID, commentDetail.CommentType, addCommentOrderStatus, _
                                transDetail.SaleMode, 0, addCommentLinkStatus, clsUtilData.POSStaffData.iStaffID, clsUtilData.POSComputerID, transDetail.TableID, 0, 0, nowDateForMySQL,
                                newTotalPriceRoundingType, clsUtilData.dtOrderDetailField)

                ' A comment link row is written for each new order row, and it carries the shop
                ' ID.
                POSOrderMySQL.AddNewOrderCommentLink(clsVariable.POSDBUtil, clsVariable.POSConn, mySqlTrans, addNewOrderID, transDetail.TransactionID, transDetail.ComputerID, commentDetail.CommentID, commentDetail.CommentCode, CInt(commentDetail.Amount), _
                                commentDetail.CommentType, clsUtilData.POSShopID, 0)
            Next

            mySqlTrans.Commit()
        Catch ex As Exception
            mySqlTrans.Rollback()
            resultText = "Error :" & ex.ToString
            Return False
        End Try

        RefreshOrderList(clsVariable, False, False, transDetail)
        resultText = ""
        Return True
    End Function
#End Region

#Region "Clone/manage Order detail and Summary detail"

    ''' <summary>
    ''' Rebuilds orderCommentList from the database for one order, with names switched to the
    ''' current language. Each entry's price is Price × Amount, so 20 × 3 gives 60. A new list
    ''' always replaces what the caller passed. On an exception False is returned, and the list may
    ''' be only partly filled.
    ''' </summary>
    Public Function GetCurrentCommentOrderList(ByVal orderID As Integer, ByVal transDetail As Data_TransactionDetail, ByRef orderCommentList As List(Of Data_CommentForOrder), ByRef resultText As String) As Boolean
        Try
            Dim orderCommentListData As DataTable = POSOrderMySQL.GetCommentForOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, orderID)

            ' Names are localized in the DataTable before the entries are built, so every entry
            ' carries the translated name.
            clsUtilData.SetProductNameBaseOnCurrentLanguageID(2, orderCommentListData)

            orderCommentList = New List(Of Data_CommentForOrder)
            For row As Integer = 0 To orderCommentListData.Rows.Count - 1
                orderCommentList.Add(Data_CommentForOrder.NewCommentForOrderProduct(orderCommentListData.Rows(row).Item("ProductID"), orderCommentListData.Rows(row).Item("ProductName"),
                                orderCommentListData.Rows(row).Item("Amount"), orderCommentListData.Rows(row).Item("Price") * orderCommentListData.Rows(row).Item("Amount"), orderCommentListData.Rows(row).Item("ProductSetType"),
                                orderCommentListData.Rows(row).Item("OrderStatusID"), orderCommentListData.Rows(row).Item("PrintStatus"), orderCommentListData.Rows(row).Item("RequireAddAmountForProduct")))

            Next
        Catch ex As Exception
            resultText = ex.ToString
            Return False
        End Try

        resultText = ""
        Return True
    End Function

    Public Function GetCurrentCommentTransactionList(ByVal transDetail As Data_TransactionDetail, ByRef orderCommentList As List(Of Data_CommentForOrder), ByRef resultText As String) As Boolean
        ' Transaction-level comments are read through the order query with order ID 0.
        Return GetCurrentCommentOrderList(0, transDetail, orderCommentList, resultText)
    End Function

    Public Function CloneOrderFromOtherTransaction(ByVal fromTransactionID As Integer, ByVal fromComputerID As Integer, ByVal alreadySubmitOrder As Boolean, ByVal orderStaffID As Integer, ByVal cloneTime As String,
                                                   ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        ' Pass-through; the cloning rules live in CloneOrderDetail.
        Return CloneOrderDetail(clsVariable, fromTransactionID, fromComputerID, alreadySubmitOrder, orderStaffID, cloneTime, transDetail, resultText)
    End Function

    Public Function RefreshTransactionOrderAndDiscountDetail(ByRef transDetail As Data_TransactionDetail) As Boolean
        ' Passes True as the first refresh flag, where the comment methods in this class pass
        ' False.
        Return RefreshOrderList(clsVariable, True, False, transDetail)
    End Function

    Public Function RefreshTransactionDiscountDetailAndSummary(ByVal refreshDiscountDetail As Boolean, ByVal reCalculateDiscount As Boolean, ByRef transDetail As Data_TransactionDetail) As Boolean
        ' Always reports success; no failure from RefreshDiscountPrice reaches the caller.
        RefreshDiscountPrice(clsVariable, refreshDiscountDetail, reCalculateDiscount, transDetail)
        Return True
    End Function

    Public Function RefreshDepositTransactionOrder(ByVal depositTransID As Integer, ByVal depositTransComID As Integer, ByVal calDiscountFrom As Integer, ByRef depositOrderList As List(Of Data_OrderDetail)) As Boolean
        Return RefreshDepositOrderList(clsVariable, depositTransID, depositTransComID, calDiscountFrom, depositOrderList)
    End Function

    Public Function GetTransactionOrderAndProcessList(ByVal transID As Integer, ByVal transComID As Integer, ByVal isFrontTable As Boolean, ByVal tableID As Integer, ByVal includeAllProcessOrderFromThisTable As Boolean, ByRef orderAndProcessList As List(Of Data_OrderAndProcessDetail)) As Boolean
        Return GetOrderDetailAndProcessList(clsVariable, transID, transComID, isFrontTable, tableID, includeAllProcessOrderFromThisTable, orderAndProcessList)
    End Function

    Public Function GetCurrentNoProcessOrderForTableBarCodeID(ByVal transID As Integer, ByVal transComID As Integer, ByVal tableBarCodeID As Integer, ByVal isFrontTable As Boolean) As Integer
        Return GetCurrentNoOfProcessOrder(clsVariable, transID, transComID, tableBarCodeID, isFrontTable)
    End Function

    Public Function GetDisplaySummaryPriceList(ByVal transDetail As Data_TransactionDetail, ByVal isDisplayPromotionName As Boolean) As List(Of Data_DisplayColumnAndValue)
        ' Reads only the summary and other-income list from transDetail, with False as the fixed
        ' last argument.
        Return SetDisplaySummaryList(clsVariable, isDisplayPromotionName, transDetail.TransactionSummary, transDetail.OtherIncomeList, False)
    End Function

    Public Function ResetMemberDiscount(ByRef transDetail As Data_TransactionDetail) As Boolean
        ' Always True; the module call returns nothing to check.
        ClearMemberDiscountData(clsVariable, transDetail)
        Return True
    End Function

    Public Function CheckAndResetMemberPromotionPackageCurrentMemberAndReCalculateDiscount(ByRef transDetail As Data_TransactionDetail, ByVal newMemberID As Integer) As Boolean
        Dim changeMemberSuccess As Boolean
        ' A False from the package check is passed straight back. When the member really changed,
        ' discounts are recalculated starting from CalculateDiscountPriority(0). The local
        ' resultText is discarded.
        If MemberPromotionPackage_CheckAndResetPromotionPackageAndReCalculateDiscountForCurrentMember(clsVariable, newMemberID, transDetail, changeMemberSuccess) = False Then Return False
        ' As the member dialog does: after a reset the remaining discounts are recalculated from the first priority.
        Dim resultText As String = ""
        If changeMemberSuccess = True Then Return CalculateDiscountModule.CalculateDiscountForNormalTransaction(clsVariable, transDetail, clsUtilData.CalculateDiscountPriority(0), True, resultText)
        Return True
    End Function

#End Region

#Region "Delete Order"

    Public Function DeleteAllFastFoodAndRetailOrder(ByVal isDeleteOrderTransaction As Boolean, ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        ' Defaults to checking order statuses and to the current staff member as the deleting
        ' staff.
        Return DeleteAllFastFoodAndRetailOrder(isDeleteOrderTransaction, False, clsUtilData.POSStaffData.iStaffID, transDetail, resultText)
    End Function

    Public Function DeleteAllFastFoodAndRetailOrder(ByVal isDeleteOrderTransaction As Boolean, ByVal noCheckingOrderStatus As Boolean, ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        ' Lets the caller skip the status checks while still using the current staff member.
        Return DeleteAllFastFoodAndRetailOrder(isDeleteOrderTransaction, noCheckingOrderStatus, clsUtilData.POSStaffData.iStaffID, transDetail, resultText)
    End Function

    ''' <summary>
    ''' Deletes every order row of the bill except those with status 3 or 4. It checks first, unless
    ''' told not to, that nothing blocks a whole-bill delete. The rows are then sorted into history,
    ''' checker/KDS and plain delete groups, one transaction removes them, and the in-memory list is
    ''' cleared. Last, discounts are recalculated, or, when the whole transaction is being deleted,
    ''' vouchers, coupons and other income are released.
    ''' </summary>
    Public Function DeleteAllFastFoodAndRetailOrder(ByVal isDeleteOrderTransaction As Boolean, ByVal noCheckingOrderStatus As Boolean, ByVal deleteStaffID As Integer, ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        If noCheckingOrderStatus = False Then
            ' With PrintToKitchen = 1 and a transaction that did not come from a deposit, any row
            ' with status 1 or 5 blocks the delete.
            If clsUtilData.POSComputerProperty.Item("PrintToKitchen") = 1 And transDetail.FromDepositTransactionID = 0 Then
                For Each orderData As Data_OrderDetail In transDetail.OrderList
                    Select Case orderData.iOrderStatus
                        Case 1, 5
                            resultText = POSLanguageFunction.GetLanguageText(5, 12, "ไม่อนุญาตให้ยกเลิกบิลทั้งบิลได้เนื่องจากมีรายการที่สั่งพิมพ์แล้ว")
                            Return False
                    End Select
                Next
            End If

            ' Counts the rows already in status 3 or 4. When a bill has been printed
            ' (NoPrintBillDetail nonzero), any other row blocks the delete. For example, 5 rows of
            ' which 2 are status 3 gives 5 > 2, so the delete is refused.
            Dim deleteCount As Integer = 0

            For Each orderData As Data_OrderDetail In transDetail.OrderList
                Select Case orderData.iOrderStatus
                    Case 3, 4
                        deleteCount += 1
                End Select
            Next

            If transDetail.NoPrintBillDetail <> 0 And transDetail.OrderList.Count <> 0 _
                And transDetail.OrderList.Count > deleteCount Then
                resultText = POSLanguageFunction.GetLanguageText(5, 12, "ไม่อนุญาตให้ยกเลิกบิลทั้งบิลได้เนื่องจากมีรายการที่สั่งพิมพ์แล้ว")
                Return False
            End If
        End If

        Dim deleteOrderStatus As Integer

        ' A VoidBillProduceProductOption of 2 selects status 98, and anything else selects 99. The
        ' value goes only to the checker and KDS delete calls.
        If clsUtilData.POSShopProperty("VoidBillProduceProductOption") = 2 Then
            deleteOrderStatus = 98
        Else
            deleteOrderStatus = 99
        End If

        Dim deleteOrderInMySQL As String = ""
        Dim deleteBarCode() As Integer = {}
        Dim addCommentOrderDetailID() As Integer = {}

        ' Statuses 3 and 4 are kept. Every other row goes into the comma list that is deleted.
        ' Statuses 2 and 8 also get history as deleted, and statuses 1 and 5 get history as
        ' printed rows when PrintToKitchen is 1 or as deleted otherwise. Any other status is
        ' deleted without history.
        For Each orderData As Data_OrderDetail In transDetail.OrderList
            Select Case orderData.iOrderStatus
                Case 3, 4
                Case Else
                    deleteOrderInMySQL &= CStr(orderData.iOrderID) & ", "
                    Select Case orderData.iOrderStatus
                        Case 2, 8
                            ReDim Preserve deleteBarCode(deleteBarCode.Length)
                            deleteBarCode(deleteBarCode.Length - 1) = orderData.iOrderID
                        Case 1, 5
                            If clsUtilData.POSComputerProperty.Item("PrintToKitchen") = 1 Then
                                ReDim Preserve addCommentOrderDetailID(addCommentOrderDetailID.Length)
                                addCommentOrderDetailID(addCommentOrderDetailID.Length - 1) = orderData.iOrderID
                            Else
                                ReDim Preserve deleteBarCode(deleteBarCode.Length)
                                deleteBarCode(deleteBarCode.Length - 1) = orderData.iOrderID
                            End If

                    End Select
            End Select
        Next

        If deleteOrderInMySQL <> "" Then
            ' Drops the trailing ", ", so "12, 15, " becomes "12, 15". An empty list becomes "-1"
            ' so the IN clauses built from it are never empty.
            deleteOrderInMySQL = Mid(deleteOrderInMySQL, 1, Len(deleteOrderInMySQL) - 2)
        Else
            deleteOrderInMySQL = "-1"
        End If

        If clsUtilData.POSLink2OtherSystem.HasValueDesignCashCardFeature Then
            ' Value-card top-ups are removed before the transaction starts. A failure here returns
            ' before any row is touched.
            If DeleteTopupOrderForValueDesign(clsVariable, transDetail, deleteOrderInMySQL, resultText) = False Then
                Return False
            End If
        End If

        Dim displayScreenOrderData As String = ""

        ' One server timestamp is used for the history rows, the checker/KDS deletes and the later
        ' KDS refresh.
        Dim nowDate As Date = POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
        Dim dateTimeString As String = FormatDateTimeForMySQL(nowDate)

        Dim mySqlTrans As MySql.Data.MySqlClient.MySqlTransaction = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
        Try
            If deleteBarCode.Length > 0 Then
                ' Rows in deleteBarCode get history with target status 6.
                Dim toOrderStatusID As Integer = 6
                POSDBSQLFront.POSManageTransactionHistory.InsertDeleteOrderHistory(clsVariable.POSDBUtil, clsVariable.POSConn, mySqlTrans, clsUtilData.dtHistoryOfChangeDetailField, _
                                   transDetail.TransactionID, transDetail.ComputerID, deleteBarCode, deleteStaffID, clsUtilData.POSComputerID, _
                                   transDetail.TableID, nowDate, toOrderStatusID, "Delete All Order")
            End If

            If addCommentOrderDetailID.Length > 0 Then
                Dim toOrderStatusID As Integer
                ' Printed rows get target status 27 when a bill has been printed, and 1 otherwise.
                If transDetail.NoPrintBillDetail > 0 Then
                    toOrderStatusID = 27
                Else
                    toOrderStatusID = 1
                End If
                POSDBSQLFront.POSManageTransactionHistory.InsertDeleteOrderHistory(clsVariable.POSDBUtil, clsVariable.POSConn, mySqlTrans, clsUtilData.dtHistoryOfChangeDetailField, _
                                   transDetail.TransactionID, transDetail.ComputerID, addCommentOrderDetailID, deleteStaffID, clsUtilData.POSComputerID, _
                                   transDetail.TableID, nowDate, toOrderStatusID, "Delet All Order")
            End If


            ' Checker systems 1 and 2 remove process rows only for the printed rows. System 3
            ' removes KDS rows for the printed and the deleted rows together, and collects the
            ' display data that the KDS refresh after the commit needs.
            Select Case clsUtilData.POSShopProperty.Item("HasCheckerSystem")
                Case 1, 2
                    POSOrderMySQL.DeleteOrderProcessDetailFromOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, mySqlTrans, clsUtilData.POSShopID, addCommentOrderDetailID, _
                                transDetail.TransactionID, transDetail.ComputerID, deleteOrderStatus, deleteStaffID, dateTimeString)
                Case 3
                    Dim updateKDSDisplayDev_Data As String = ""
                    Dim deleteProcessHaveBarCodeID() As Integer = {}
                    ' Printed-row IDs go first, followed by the deleted-row IDs, all in one array
                    ' for the single KDS call.
                    For i As Integer = 0 To addCommentOrderDetailID.Length - 1
                        ReDim Preserve deleteProcessHaveBarCodeID(deleteProcessHaveBarCodeID.Length)
                        deleteProcessHaveBarCodeID(deleteProcessHaveBarCodeID.Length - 1) = addCommentOrderDetailID(i)
                    Next
                    For i As Integer = 0 To deleteBarCode.Length - 1
                        ReDim Preserve deleteProcessHaveBarCodeID(deleteProcessHaveBarCodeID.Length)
                        deleteProcessHaveBarCodeID(deleteProcessHaveBarCodeID.Length - 1) = deleteBarCode(i)
                    Next
                    If deleteProcessHaveBarCodeID.Length > 0 Then
                        POSOrderProcessSQL.POSOrderProcessSQL.KDS_DeleteKDSOrderProcessDetail(clsVariable.POSDBUtil, clsVariable.POSConn, mySqlTrans, transDetail.TransactionID, transDetail.ComputerID, deleteProcessHaveBarCodeID,
                                                                                              False, deleteOrderStatus, deleteStaffID, dateTimeString, updateKDSDisplayDev_Data)
                        If updateKDSDisplayDev_Data <> "" Then
                            displayScreenOrderData &= updateKDSDisplayDev_Data & ", "
                        End If
                    End If
            End Select

            ' The main delete, plus prepaid top-up info and web-API order rows when those features
            ' are on, all use the same comma list inside the transaction.
            POSOrderMySQL.DeleteOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, mySqlTrans, deleteOrderInMySQL, transDetail.TransactionID, transDetail.ComputerID)
            If clsUtilData.POSHasPrepaidCardFeature = True Or clsUtilData.POSLink2OtherSystem.HasValueDesignCashCardFeature = True Then
                POSOrderMySQL.DeleteOrderPrepaidTopupInfo(clsVariable.POSDBUtil, clsVariable.POSConn, mySqlTrans, deleteOrderInMySQL, transDetail.TransactionID, transDetail.ComputerID)
            End If

            If clsUtilData.POSOrderingFromWebAPIFeature = True Then
                POSOrderMySQL.DeleteOrderDetailOrderAPI(clsVariable.POSDBUtil, clsVariable.POSConn, mySqlTrans, deleteOrderInMySQL, transDetail.TransactionID, transDetail.ComputerID)
            End If

            mySqlTrans.Commit()
        Catch ex As Exception
            ' resultText is captured before the rollback, so a rollback error cannot stop the
            ' original exception from being reported.
            resultText = ex.ToString
            mySqlTrans.Rollback()
            Return False
        End Try

        ' These run only after a successful commit and outside the transaction. The bill is
        ' flagged as having no orders, and the in-memory list is emptied to match.
        POSOrderMySQL.UpdateTransactionHasOrder(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, False)
        transDetail.OrderList.Clear()

        If isDeleteOrderTransaction = False Then
            ' Keeping the transaction: discounts are recalculated for the now-empty order list.
            RefreshDiscountPrice(clsVariable, False, True, transDetail)
        Else
            Dim deleteVoucherCoupon As Boolean = False

            ' Deleting the whole transaction: each voucher's use is deleted in the database before
            ' ClearVoucherDiscountData runs, and coupons follow the same order.
            For row As Integer = 0 To transDetail.TransactionDiscountDetail.VoucherDetailList.Count - 1
                Dim data As VoucherDetail_Data = transDetail.TransactionDiscountDetail.VoucherDetailList(row)
                POSDiscountMySQL.DeleteUseVoucherCoupon(clsVariable.POSDBUtil, clsVariable.POSConn, data.VoucherTypeID, data.VoucherID, data.VoucherComputerID)
                deleteVoucherCoupon = True
            Next
            CalculateDiscountModule.ClearVoucherDiscountData(clsVariable, transDetail)

            For row As Integer = 0 To transDetail.TransactionDiscountDetail.CouponDetailList.Count - 1
                Dim data As CouponDetail_Data = transDetail.TransactionDiscountDetail.CouponDetailList(row)
                POSDiscountMySQL.DeleteUseVoucherCoupon(clsVariable.POSDBUtil, clsVariable.POSConn, data.CouponTypeID, data.CouponID, data.CouponComputerID)
                deleteVoucherCoupon = True
            Next
            CalculateDiscountModule.ClearCouponDiscountData(clsVariable, transDetail)

            ' Pay-by-voucher data is removed only if at least one voucher or coupon was released
            ' above.
            If deleteVoucherCoupon Then
                POSDiscountMySQL.DeleteAllDataInPayByVoucherFront(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID)
            End If

            ' Other income is deleted only when the in-memory list has entries.
            If transDetail.OtherIncomeList.Count > 0 Then
                OtherIncomeSQL.DeleteOtherIncomeDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, "")
            End If

        End If

        Select Case clsUtilData.POSShopProperty.Item("HasCheckerSystem")
            Case 3
                ' The KDS display refresh is queued only after the commit, using the collected
                ' data with its trailing ", " removed.
                If displayScreenOrderData <> "" Then
                    displayScreenOrderData = Mid(displayScreenOrderData, 1, Len(displayScreenOrderData) - 2)
                    clsVariable.clsPrintJobOrder.InsertRefreshKDSForDisplayData(clsUtilData.POSComputerID, displayScreenOrderData, dateTimeString)
                End If
        End Select

        resultText = ""
        Return True
    End Function
#End Region

#Region "Edit Order"

    ''' <summary>
    ''' When the module's edit used the quantity option, the order is submitted and printed at once,
    ''' with discounts refreshed.
    ''' </summary>
    Public Function EditOrderDetail(ByVal editOrderID As Integer, ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        Dim hasEditQuantityOption As Boolean = False

        If AddEditDeleteModule.EditOrderDetail(clsVariable, editOrderID, transDetail, hasEditQuantityOption, resultText) = False Then
            Return False
        End If
        If hasEditQuantityOption = False Then
            Return True
        Else
            Return SubmitAndPrintProduct(True, clsUtilData.POSStaffData, True, transDetail, resultText)
        End If
    End Function

    Public Function EditAmountOrDetailOfFlexibleProduct(ByVal editOrderID As Integer, ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        Return EditFlexibleProduct(clsVariable, editOrderID, transDetail, resultText)

    End Function

    ''' <summary>
    ''' Amount-only edit: the price slot gets a fixed -1. EditOrderAmountAndPrice decides how that
    ''' value is read.
    ''' </summary>
    Public Function EditOrderAmount(ByVal editOrderID As Integer, ByVal editAmount As Decimal, ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        Return EditOrderAmountAndPrice(clsVariable, editOrderID, editAmount, -1, False, transDetail, resultText)
    End Function

    Public Function EditOrderPrice(ByVal editOrderID As Integer, ByVal editPrice As Decimal, ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        ' Price-only edit: the amount slot gets a fixed -9999, read by EditOrderAmountAndPrice.
        Return EditOrderAmountAndPrice(clsVariable, editOrderID, -9999, editPrice, False, transDetail, resultText)
    End Function
#End Region

#Region "Change Order Detail"
    Public Function DeleteOrderInTransaction(ByVal deleteOrderID() As Integer, ByRef transDetail As Data_TransactionDetail, ByVal defaultAuthorizeStaffID As Integer, ByRef resultText As String) As Boolean
        ' Supplies an empty Data_POSAuthorize and a throwaway result ID, so only resultText
        ' reaches the caller.
        Return DeleteOrderInTransaction(deleteOrderID, transDetail, defaultAuthorizeStaffID, New Data_POSAuthorize, 0, resultText)
    End Function

    Public Function DeleteOrderInTransaction(ByVal deleteOrderID() As Integer, ByRef transDetail As Data_TransactionDetail, ByVal defaultAuthorizeStaffID As Integer, ByVal fromWebDeleteReason As Data_POSAuthorize, ByRef resultID As Integer, ByRef resultText As String) As Boolean
        Return DeleteOrderInTransactionProcess(clsVariable, deleteOrderID, transDetail, defaultAuthorizeStaffID, fromWebDeleteReason, resultID, resultText)
    End Function

    Public Function DeleteOrderWithAmountInTransaction(ByVal deleteOrderID As Integer, ByVal deleteOrderAmount As Decimal, ByRef transDetail As Data_TransactionDetail, ByVal defaultAuthorizeStaffID As Integer, ByRef resultText As String) As Boolean
        ' Same defaults as the array overload: an empty authorize record, with the result ID
        ' discarded.
        Return DeleteOrderWithAmountInTransaction(deleteOrderID, deleteOrderAmount, transDetail, defaultAuthorizeStaffID, New Data_POSAuthorize, 0, resultText)
    End Function

    Public Function DeleteOrderWithAmountInTransaction(ByVal deleteOrderID As Integer, ByVal deleteOrderAmount As Decimal, ByRef transDetail As Data_TransactionDetail, ByVal defaultAuthorizeStaffID As Integer, ByVal fromWebDeleteReason As Data_POSAuthorize, ByRef resultID As Integer, ByRef resultText As String) As Boolean
        Return DeleteOrderWithAmountInTransactionProcess(clsVariable, deleteOrderID, deleteOrderAmount, transDetail, defaultAuthorizeStaffID, fromWebDeleteReason, resultID, resultText)
    End Function

    ''' <summary>
    ''' Reprints the rows that moved between tables. An empty ID list returns True at once. Only
    ''' rows still in status 1 or 5 are kept, and the ticket is labelled "from-&gt;to" with a
    ''' localized prefix for front functions 8 and 11.
    ''' </summary>
    Public Function PrintChangeOrder(ByVal transID As Integer, ByVal transComID As Integer, ByVal fromTableID As Integer, ByVal toTableID As Integer, ByVal frontFunctionID As Integer, _
                                     ByVal changeOrderID As String, ByVal changeStaffID As Integer, ByVal changeStaffCode As String, ByVal changeStaffFirstName As String, ByVal changeStaffLastName As String, ByVal changeReason As String, _
                                         ByRef resultText As String) As Boolean
        If changeOrderID = "" Then
            Return True
        End If

        Dim dtTransDetail As DataTable

        dtTransDetail = POSDBSQLFront.POSManageTransaction.GetTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, True)

        Dim NoCustomer As Integer
        Dim isSplitTransaction As Boolean
        Dim saleDate As DateTime
        Dim saleMode As Integer
        ' When the transaction row is missing: 0 customers, not split, sale mode 1.
        If dtTransDetail.Rows.Count <> 0 Then

            NoCustomer = CInt(dtTransDetail.Rows(0).Item("NoCustomer"))
            If dtTransDetail.Rows(0).Item("IsSplitTransaction") = 1 Then
                isSplitTransaction = True
            Else
                isSplitTransaction = False
            End If
            ' The POS business date is used as the sale date, not a date read from the
            ' transaction.
            saleDate = clsUtilData.POSCurrentDate
            saleMode = CInt(dtTransDetail.Rows(0).Item("SaleMode"))

        Else
            NoCustomer = 0
            isSplitTransaction = False
            saleMode = 1
        End If

        Dim orderStatus As String = "1,5"

        ' changeOrderID is replaced by the filtered list, so only rows in status 1 or 5 are
        ' reprinted.
        changeOrderID = POSOrderMySQL.GetListOfOrderDetailID(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, changeOrderID, orderStatus)

        Dim fromTableName, toTableName As String
        fromTableName = POSDBSQLFront.POSManageTransaction.GetTableName(clsVariable.POSDBUtil, clsVariable.POSConn, fromTableID)
        toTableName = POSDBSQLFront.POSManageTransaction.GetTableName(clsVariable.POSDBUtil, clsVariable.POSConn, toTableID)

        Dim printType As String

        Select Case frontFunctionID
            Case 8, 11
                printType = POSLanguageFunction.GetLanguageText(5, 17, "ย้ายรายการทั้งหมด ")
            Case Else
                printType = ""
        End Select

        ' Table names are joined with an arrow, so tables "T1" and "T5" give "T1->T5".
        toTableName = fromTableName & "->" & toTableName

        Return clsVariable.clsPrintJobOrder.RePrintJobOrderFromFront(transID, transComID, changeOrderID, saleMode, toTableID, toTableName, _
              NoCustomer, "", False, changeStaffID, changeStaffCode, changeStaffFirstName, changeStaffLastName, saleDate, clsUtilData.POSComputerID, _
              frontFunctionID, printType, changeReason, isSplitTransaction, True, _
              resultText)

    End Function
#End Region

#Region "Return Product"
    Public Function ReturnProduct(ByRef transDetail As Data_TransactionDetail, ByVal returnStaffID As Integer, ByRef resultText As String) As Boolean
        ' Pass-through; the return rules live in ReturnProductProcess.
        Return ReturnProductProcess(clsVariable, transDetail, returnStaffID, resultText)
    End Function

    Public Function ReprintOrder(ByVal transDetail As Data_TransactionDetail, ByVal reprintReason As String, ByVal reprintStaffID As Integer) As Boolean
        ' A modal form does the whole reprint, and the method always returns True whatever
        ' happened in it.
        Dim frmReprint As New frmReprintOrder(clsVariable, transDetail, reprintStaffID, reprintReason)
        frmReprint.ShowDialog()
        Return True
    End Function
#End Region

#Region "AfterEditProductDetail"
    Public Function SubmitAndPrintProduct(ByVal printOrder As Boolean, ByVal submitStaff As Data_StaffDetail, ByVal refreshDiscount As Boolean, ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        ' Shared entry point for submitting and printing. The buffet auto-submit and
        ' EditOrderDetail in this class also call it.
        Return RefreshTransactionModule.SubmitAndPrintProduct(clsVariable, printOrder, submitStaff, refreshDiscount, transDetail, resultText)
    End Function

    Public Sub PrintKDSSummaryWhenHoldOrder(ByVal transDetail As Data_TransactionDetail)
        Dim resultText As String = ""
        ' The printer call's resultText is discarded, so a failure is not reported to the caller.
        clsVariable.clsPrintJobOrder.KDS_PrintOrderProcessSummaryToPrinterWhenHoldTransaction(transDetail.TransactionID, transDetail.ComputerID, clsUtilData.POSComputerID, resultText)

    End Sub

    Public Sub InsertKDSRefreshDataForDisplayQueueAndSendMessage(ByVal transID As Integer, ByVal transComID As Integer)
        ' Queues the KDS refresh under this POS computer's ID.
        clsVariable.clsPrintJobOrder.InsertKDSRefreshDataForDisplayQueueAndSendMessage(transID, transComID, clsUtilData.POSComputerID)
    End Sub

    Public Function GetNumberOfPrintNoInPrintJobOrder(ByVal groupOfOrderFromComputerID As String) As Integer
        Return clsVariable.clsPrintJobOrder.GetNoOfPrintNoInPrintJobOrder(groupOfOrderFromComputerID)
    End Function
#End Region

#Region "Add Bonus Product "

    ''' <summary>
    ''' Values returned by GetFlexibleAddProductType. The module function decides which one applies
    ''' to a flexible product.
    ''' </summary>
    Public Enum FlexibleAddProductType
        NormalFlexible = 0
        BuffetProduct = 1
        NotAddFlexibleAsCopyOfAddAmount = 2
    End Enum

    Public Function GetFlexibleAddProductType(ByVal flexProductID As Integer) As FlexibleAddProductType
        Return AddEditDeleteModule.GetFlexibleAddProductType(clsVariable, flexProductID)
    End Function

#End Region

#Region "CopyOrderToNewOrderDetailFront"
    Public Function CopyOrderToNewOrderDetailFront(ByVal fromTransID As Integer, ByVal fromComID As Integer, ByVal fromOrderID As Integer, ByVal fromTableID As Integer,
                                              ByVal toTransID As Integer, ByVal toComID As Integer, ByVal toTableID As Integer,
                                              ByVal productID As Integer, ByVal productSet As Integer,
                                              ByVal copyAmount As Decimal, ByVal copyStaffID As Integer, ByVal copyFromComID As Integer,
                                         ByVal copyDateTime As Date, ByVal saleDate As Date, ByVal frontFunctionID As Integer, ByVal copyReason As String,
                                         ByRef copyOrderToID As String, ByRef resultText As String) As Boolean
        ' Copy without split details: isForSplitTransaction False and empty split names.
        Return CopyOrderToNewOrderDetailFront(fromTransID, fromComID, fromOrderID, fromTableID, toTransID, toComID, toTableID, _
                                              productID, productSet, copyAmount, copyStaffID, copyFromComID, copyDateTime, saleDate, _
                                              frontFunctionID, copyReason, False, "", "", copyOrderToID, resultText)
    End Function

    Public Function CopyOrderToNewOrderDetailFront(ByVal fromTransID As Integer, ByVal fromComID As Integer, ByVal fromOrderID As Integer, ByVal fromTableID As Integer,
                                              ByVal toTransID As Integer, ByVal toComID As Integer, ByVal toTableID As Integer,
                                              ByVal productID As Integer, ByVal productSet As Integer,
                                              ByVal copyAmount As Decimal, ByVal copyStaffID As Integer, ByVal copyFromComID As Integer,
                                              ByVal copyDateTime As Date, ByVal saleDate As Date, ByVal frontFunctionID As Integer, ByVal copyReason As String,
                                              ByVal isForSplitTransaction As Boolean, ByVal fromSplitName As String, ByVal toSplitName As String,
                                              ByRef copyOrderToID As String, ByRef resultText As String) As Boolean

        ' Passes a fixed True just after saleDate. The remaining arguments go through unchanged.
        Return CopyOrderDetailToNewOrderDetailFront(clsVariable, fromTransID, fromComID, fromOrderID, fromTableID, toTransID, toComID, toTableID, _
                                              productID, productSet, copyAmount, copyStaffID, copyFromComID, copyDateTime, saleDate, True, _
                                              frontFunctionID, copyReason, isForSplitTransaction, fromSplitName, toSplitName, copyOrderToID, resultText)
    End Function
#End Region

#Region "Update amount of parent flexible"
    Public Function UpdateAmountOfFlexibleProductWhenMoveOrder(ByVal transID As Integer, ByVal transComID As Integer, ByVal editOrderData As Data_OrderDetail,
                                                               ByVal tableID As Integer, ByVal saleDate As Date, ByVal newAmount As Decimal, ByVal editStaffID As Integer, ByRef resultText As String) As Boolean
        Dim addProductID() As Integer = {}
        Dim addProductAmount() As Decimal = {}

        ' Supplies empty add-product arrays and a new DataTable together with two False flags, so
        ' the update carries no extra added products.
        Return UpdateAmountOfFlexibleProduct(clsVariable, transID, transComID, editOrderData, tableID, saleDate, newAmount, editStaffID, False, False, New DataTable, _
                                             addProductID, addProductAmount, resultText)
    End Function
#End Region

#Region "Promotion"

    Public Sub ReCheckBonusProductListInOrderDetail(ByVal transID As Integer, ByVal comID As Integer, ByVal transSaleDate As Date)

        Dim isHadDeleteBonusProduct As Boolean = True

        If isHadDeleteBonusProduct = True Then
            Return
        End If

        Dim dtOrderDetail As DataTable
        dtOrderDetail = POSDiscountMySQL.GetNPromotionProductInOrderTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transID, comID)

        If dtOrderDetail.Rows.Count = 0 Then
            Return
        End If

        isHadDeleteBonusProduct = False
        For row As Integer = 0 To dtOrderDetail.Rows.Count - 1
            Select Case dtOrderDetail.Rows(row).Item("OrderStatusID")
                Case 5, 8, 7
                    isHadDeleteBonusProduct = True
                Case Else
                    If dtOrderDetail.Rows(row).Item("AmountType") <> 0 Then
                        Select Case dtOrderDetail.Rows(row).Item("AmountType")
                            Case 3, 4, 5, 6, 9, 10
                                Return
                        End Select
                    End If
            End Select
        Next

        If isHadDeleteBonusProduct = False Then
            Return
        End If

        POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(5, 18, "เนื่องจากการย้ายสินค้าบางรายการในออเดอร์นี้ ทำการย้ายสินค้าที่มีโปรโมชั่นแลกซื้อออกไป") + vbLf _
                                                            + POSLanguageFunction.GetLanguageText(5, 19, "โปรแกรมจะทำการลบสินค้าที่แถมหรือแลกซื้อที่เหลืออยู่ในออเดอร์นี้"), _
                                                       POSLanguageFunction.GetLanguageText(5, 20, "ลบสินค้าแถมหรือแลกซื้อ"), MessageBoxIcon.Information)

        Dim deleteBarCode(0) As Integer
        Dim nowDateForMySQL As String = FormatDateTimeForMySQL(POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))

        Dim mySqlTrans As MySql.Data.MySqlClient.MySqlTransaction = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
        Try
            For row As Integer = 0 To dtOrderDetail.Rows.Count - 1
                If dtOrderDetail.Rows(row).Item("OrderStatusID") = 5 Then
                    Select Case dtOrderDetail.Rows(row).Item("ProductSetType")
                        Case 1
                            deleteBarCode(0) = dtOrderDetail.Rows(row).Item("OrderDetailID")
                            POSOrderMySQL.DeleteProductInProductSet(clsVariable.POSDBUtil, clsVariable.POSConn, mySqlTrans, deleteBarCode, transID, comID, transSaleDate, clsUtilData.POSShopProperty("OrderSpaStaffByQueue"), clsUtilData.noRangeInHour, clsUtilData.noMinuteInRange,
                                                                clsUtilData.POSShopProperty("HasCheckerSystem"), clsUtilData.POSShopID, clsUtilData.POSStaffData.iStaffID, nowDateForMySQL)
                        Case 4
                            POSPackageMySQL.DeletePackageDetail(clsVariable.POSDBUtil, clsVariable.POSConn, mySqlTrans, transID, comID, dtOrderDetail.Rows(row).Item("OrderDetailID"),
                                                                  transSaleDate, clsUtilData.POSShopProperty("OrderSpaStaffByQueue"), clsUtilData.noRangeInHour, clsUtilData.noMinuteInRange,
                                                                  clsUtilData.POSStaffData.iStaffID, nowDateForMySQL)
                    End Select
                    POSOrderMySQL.DeleteOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, mySqlTrans, dtOrderDetail.Rows(row).Item("OrderDetailID"), transID, comID)
                End If
            Next
            mySqlTrans.Commit()
        Catch ex As Exception
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(ex.Message, POSLanguageFunction.GetLanguageText(5, 21, "ตรวจสอบสินค้าโบนัส"), MessageBoxIcon.Exclamation)
            mySqlTrans.Rollback()
        End Try

    End Sub

    ''' <summary>
    ''' Picks the member promotion that applies at openTime from the group's promotions on
    ''' operateDate and returns its price group. With no applicable promotion (index -1) the result
    ''' is 0.
    ''' </summary>
    Public Function GetMemberPromotionPriceGroupID(ByVal openTime As DateTime, ByVal memberGroupID As Integer, ByVal operateDate As DateTime) As Integer
        Dim dtPromotion As DataTable = POSDiscountMySQL.GetMemberPromotion(clsVariable.POSDBUtil, clsVariable.POSConn, memberGroupID, operateDate)
        Dim promoIndex As Integer

        promoIndex = CalculateDiscountModule.GetSelectPromotionIndex(dtPromotion, openTime, CalculateDiscountModule.FilterPromoAmountType.IncludeAllAmountType, clsUtilData.POSCalculatePromotionBaseOnSubmitDateTime)

        If promoIndex = -1 Then
            Return 0
        End If

        Return dtPromotion.Rows(promoIndex).Item("PriceGroupID")
    End Function

    ''' <summary>
    ''' Like the first overload, but it also checks the SCD VAT-exempt and manual-selection rules
    ''' against transDetail. Either check failing makes the price group 0.
    ''' </summary>
    Public Function GetMemberPromotionPriceGroupID(ByVal transDetail As Data_TransactionDetail, ByVal memberGroupID As Integer, ByVal operateDate As DateTime) As Integer
        Dim dtPromotion As DataTable
        Dim promoIndex As Integer
        Dim checkAndSelectSpecialPromoID As Integer

        dtPromotion = POSDiscountMySQL.GetMemberPromotion(clsVariable.POSDBUtil, clsVariable.POSConn, memberGroupID, operateDate)
        ' Uses the transaction's open time rather than a time passed in.
        promoIndex = CalculateDiscountModule.GetSelectPromotionIndex(dtPromotion, transDetail.OpenTime, CalculateDiscountModule.FilterPromoAmountType.IncludeAllAmountType, clsUtilData.POSCalculatePromotionBaseOnSubmitDateTime)

        If promoIndex = -1 Then
            Return 0
        End If

        Dim checkAndSelectSpecialPromoIndex As Integer
        If CalculateDiscountModule.CheckSCDExemptVATFromPromotionDataTable(clsVariable, transDetail, dtPromotion, promoIndex, checkAndSelectSpecialPromoIndex) = False Then
            Return 0
        End If
        If CalculateDiscountModule.CheckManualSelectPromtoionFromPromotionDataTable(clsVariable, transDetail, dtPromotion, promoIndex, 0, checkAndSelectSpecialPromoID) = False Then
            Return 0
        End If

        Return dtPromotion.Rows(promoIndex).Item("PriceGroupID")
    End Function

#End Region

    ''' <summary>
    ''' When any order of the transaction is missing from the price temp table, discounts are fully
    ''' recalculated and the missing IDs are logged. When nothing is missing, nothing happens.
    ''' </summary>
    Public Sub CheckAndReCreateOrderDetailPriceCalculateTemp(ByRef transDetail As Data_TransactionDetail)
        Dim orderIDString As String = POSTransactionSummaryMySQL.GetOrderIDNotInOrderDetailPriceTemp(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID)

        If orderIDString <> "" Then
            RefreshDiscountPrice(clsVariable, False, True, transDetail)
            POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, "No Data In OrderDetailPriceCalculateTemp (OrderID IN (" _
                                           & orderIDString & ")) and Recreate OrderdiscountPriceCalculateTemp : TransactionID = " & transDetail.TransactionID & " ComputerID = " & transDetail.ComputerID)
        End If
    End Sub

    ''' <summary>
    ''' Moves selected orders to another sale mode. Comment rows selected directly are swapped for
    ''' their parent order, and every selected order must be in an editable status. Flexible groups
    ''' are then widened to the parent and all its children, and comment rows linked to any
    ''' collected row are added. Only rows whose sale mode actually differs are changed.
    ''' </summary>
    Public Function ChangeOrderSaleModeInTransaction(ByVal changeOrderID() As Integer, ByVal changeToSaleMode As Integer, ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        Dim changeOrderDetailList As New List(Of Data_OrderDetail)

        If changeOrderID.Count = 0 Then
            resultText = ""
            Return True
        End If

        ' Overwrites the caller's array entries in place. Arrays are references, so the caller
        ' sees comment IDs replaced by their parent IDs.
        For row As Integer = 0 To changeOrderID.Length - 1
            For Each orderData As Data_OrderDetail In transDetail.OrderList
                If orderData.iOrderID = changeOrderID(row) Then
                    Select Case orderData.iProductSetType
                        Case 14, 15
                            changeOrderID(row) = orderData.iOrderLinkID
                    End Select
                    Exit For
                End If
            Next
        Next

        For row As Integer = 0 To changeOrderID.Length - 1
            For i As Integer = 0 To transDetail.OrderList.Count - 1
                If transDetail.OrderList.Item(i).iOrderID = changeOrderID(row) Then
                    ' Status 1 is allowed only when the shop sets AllowEditPrintedOrder to
                    ' something other than 0. Statuses 2 and 6 are always allowed, and any other
                    ' status rejects the whole request, naming the product.
                    Select Case transDetail.OrderList.Item(i).iOrderStatus
                        Case 1
                            If clsUtilData.POSShopProperty.Item("AllowEditPrintedOrder") = 0 Then
                                resultText = POSLanguageFunction.GetLanguageText(5, 22, "ไม่อนุญาตให้แก้ไขรายการ") _
                                    & " '" & transDetail.OrderList.Item(i).szProductName & "' " & POSLanguageFunction.GetLanguageText(5, 23, "เนื่องจากมีการพิมพ์ไปแล้ว")
                                Return False
                            End If
                        Case 2, 6
                            'Can Change Order to other SaleMode
                        Case Else
                            resultText = POSLanguageFunction.GetLanguageText(5, 22, "ไม่อนุญาตให้แก้ไขรายการ") & " '" & transDetail.OrderList.Item(i).szProductName & "' " & POSLanguageFunction.GetLanguageText(5, 24, "เนื่องจากรายการไม่ได้อยู่ในสถานะที่อนุญาตให้แก้ไขได้")
                            Return False
                    End Select

                    Select Case transDetail.OrderList.Item(i).iProductSetType
                        Case 0, 1
                            ' Plain rows (set type 0 or 1) are collected only when their sale mode
                            ' differs from the target.
                            If transDetail.OrderList.Item(i).iSaleMode <> changeToSaleMode Then
                                changeOrderDetailList.Add(Data_OrderDetail.CopyOrderDetail(transDetail.OrderList.Item(i)))
                            End If
                        ' For a flexible child (-6) the parent ID comes from iOrderLinkID; for a
                        ' parent (6 or 7) it is the row's own ID. The parent and every row linked
                        ' to it are then collected when their sale mode differs.
                        Case -6, 6, 7


                            Dim alreadyExistInOrder As Boolean = False
                            ' The skip test compares only the current row's ID with the collected
                            ' list, so a group reached through another member can still be scanned
                            ' again.
                            For j As Integer = 0 To changeOrderDetailList.Count - 1
                                If transDetail.OrderList.Item(i).iOrderID = changeOrderDetailList.Item(j).iOrderID Then
                                    alreadyExistInOrder = True
                                    Exit For
                                End If
                            Next

                            If alreadyExistInOrder = False Then
                                Dim orderID As Integer

                                Select Case transDetail.OrderList.Item(i).iProductSetType
                                    Case 6, 7
                                        orderID = transDetail.OrderList.Item(i).iOrderID
                                    Case -6
                                        orderID = transDetail.OrderList.Item(i).iOrderLinkID
                                End Select

                                For j As Integer = 0 To transDetail.OrderList.Count - 1
                                    If transDetail.OrderList.Item(j).iOrderID = orderID Or transDetail.OrderList.Item(j).iOrderLinkID = orderID Then
                                        If transDetail.OrderList.Item(j).iSaleMode <> changeToSaleMode Then
                                            changeOrderDetailList.Add(Data_OrderDetail.CopyOrderDetail(transDetail.OrderList.Item(j)))
                                        End If
                                    End If
                                Next
                            End If
                    End Select

                End If
            Next
        Next

        ' If nothing differs from the target sale mode, the method succeeds without writing
        ' anything.
        If changeOrderDetailList.Count = 0 Then
            resultText = ""
            Return True
        End If

        For Each data As Data_OrderDetail In transDetail.OrderList
            Select Case data.iProductSetType
                Case 14, 15
                    For row As Integer = 0 To changeOrderDetailList.Count - 1
                        ' A linked comment is collected when its parent is in the list and its own
                        ' sale mode differs. Exit For stops after the first matching parent.
                        If data.iOrderLinkID = changeOrderDetailList.Item(row).iOrderID And data.iSaleMode <> changeToSaleMode Then
                            changeOrderDetailList.Add(Data_OrderDetail.CopyOrderDetail(data))
                            Exit For
                        End If
                    Next
            End Select
        Next

        ' ChangeOrderSaleMode receives copies of the rows, not the live OrderList entries.
        Return ChangeOrderSaleMode(clsVariable, changeOrderDetailList, changeToSaleMode, transDetail, resultText)

    End Function

#End Region

#Region "Manage transaction Discount/Promotion"

#Region "Discount Dialog"

    ''' <summary>
    ''' Opens the discount form for the given type and, once the form closes, replaces transDetail
    ''' with the form's copy. Type 5, like any other value not listed, does nothing and returns
    ''' True.
    ''' </summary>
    Public Function DiscountDialog(ByVal discountType As DiscountType, ByVal staffID As Integer, ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        Try
            Select Case discountType
                Case 6
                    Dim fVoucherDiscount As New frmCouponVoucherDiscount(clsVariable, transDetail, 6)
                    fVoucherDiscount.ShowDialog()
                    transDetail = fVoucherDiscount.TransactionDetail
                Case 1
                    Dim fMemberStaffDiscount As New frmMemberStaffDiscount(clsVariable, transDetail, 1)
                    fMemberStaffDiscount.ShowDialog()
                    transDetail = fMemberStaffDiscount.TransactionDetail
                Case 2
                    Dim fStaffDiscount As New frmMemberStaffDiscount(clsVariable, transDetail, 2)
                    fStaffDiscount.ShowDialog()
                    transDetail = fStaffDiscount.TransactionDetail
                Case 3
                    Dim fCouponDiscount As New frmCouponVoucherDiscount(clsVariable, transDetail, 3)
                    fCouponDiscount.ShowDialog()
                    transDetail = fCouponDiscount.TransactionDetail
                Case 5

                Case 4
                    ' Without the other-amount permission the method returns True and opens no
                    ' form, so a refusal looks like success to the caller.
                    If IsStaffHasOtherAmountDiscountPermission(clsVariable, False) = False Then Return True
                    Dim fOtherDiscount As New frmOtherDiscount(clsVariable, transDetail, staffID)
                    fOtherDiscount.ShowDialog()
                    transDetail = fOtherDiscount.TransactionDetail

            End Select
        Catch ex As Exception
            resultText = ex.ToString
            Return False
        End Try
        resultText = ""
        Return True

    End Function

    Public Function FastDiscountDialog(ByVal staffID As Integer, ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        Try

            Dim fFastDiscount As New frmFastDiscount(clsVariable, transDetail)
            fFastDiscount.ShowDialog()
            ' The form's TransactionDetail becomes the caller's transaction, whatever was done in
            ' the dialog.
            transDetail = fFastDiscount.TransactionDetail
        Catch ex As Exception
            resultText = ex.ToString
            Return False
        End Try
        resultText = ""
        Return True

    End Function
#End Region

    Public Function ManageTransactionDiscount(ByVal staffID As Integer, ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        Try

            Dim fManageDiscount As New frmManageDiscount(clsVariable, staffID, transDetail)
            fManageDiscount.ShowDialog()
            ' Same hand-back pattern: the manage-discount form's copy of the transaction replaces
            ' the caller's.
            transDetail = fManageDiscount.TransactionDetail
        Catch ex As Exception
            resultText = ex.ToString
            Return False
        End Try
        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Rebuilds the price temp rows only for the orders missing from it, by deleting them and
    ''' initialising them again. Unlike CheckAndReCreateOrderDetailPriceCalculateTemp, it neither
    ''' recalculates discounts nor logs.
    ''' </summary>
    Public Sub ReCreateOrderDetailPriceCalculateTemp(ByVal transID As Integer, ByVal transComID As Integer)
        Dim orderIDString As String = POSTransactionSummaryMySQL.GetOrderIDNotInOrderDetailPriceTemp(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID)

        If orderIDString <> "" Then
            POSDBSQLFront.POSManagePriceAndDiscountSQL.DeleteCalculatePrice(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, orderIDString)
            POSDiscountMySQL.InitialCalculatePrice(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, _
                                                   clsUtilData.POSShopID, orderIDString)
        End If
    End Sub

    Public Function InsertPricePromotionAndBonusProductIntoOrderPromotionDetail(ByVal transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        ' Pass-through; the promotion rules live in CalculateDiscountModule.
        Return CalculateDiscountModule.InsertOrderPromotionForPricePromotionAndBonusProduct(clsVariable, transDetail, resultText)
    End Function

    Public Function ListCurrentMemberPromotion(ByVal memberGroupID As Integer, ByRef memberPromoList As List(Of Data_PromotionInfo), ByRef resultText As String) As Boolean
        Try
            ' Passes 1 as the last argument to ListPromotionInfo. Exceptions become False with the
            ' full exception text.
            memberPromoList = ListPromotionInfo(clsVariable, memberGroupID, 1)
        Catch ex As Exception
            resultText = ex.ToString
            Return False
        End Try
        resultText = ""
        Return True
    End Function

#End Region

#Region "Manage Buffet Feature"
    '------------------------------- Manage Buffet Feature --------------------
    Public Function Buffet_SetEndTimeAndCalculateExtentFee(ByRef transDetail As Data_TransactionDetail, ByVal transactionBuffetTime As Integer, _
                                                           ByRef resultText As String) As Boolean
        ' Pass-through; the buffet end time and fee are computed by the module function.
        Return SetEndTimeAndCalculateExtentFeeForBuffet(clsVariable, transDetail, transactionBuffetTime, resultText)
    End Function

#End Region

#Region "OtherIncome"

    Public Function OtherIncome_AddEditManualOtherIncome(ByRef transDetail As Data_TransactionDetail, ByRef hasUpdateData As Boolean, ByRef resultText As String) As Boolean
        ' Set before the call so the caller reads False if AddEditManualOtherIncome throws before
        ' changing it.
        hasUpdateData = False
        Try
            OtherIncomeModule.AddEditManualOtherIncome(clsVariable, transDetail, hasUpdateData)
        Catch ex As Exception
            resultText = ex.ToString
            Return False
        End Try
        resultText = ""
        Return True
    End Function

    Public Function OtherIncome_AddOtherIncomeForPayment(ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        Try
            OtherIncomeModule.AddOtherIncomeForPayment(clsVariable, transDetail)
        Catch ex As Exception
            resultText = ex.ToString
            Return False
        End Try
        resultText = ""
        Return True

    End Function

    Public Function OtherReceipt_ResetExcludeVATAndServiceCharge(ByRef transDetail As Data_TransactionDetail, ByVal skipExcludeVATAndServicechargeType As Integer, ByRef resultText As String) As Boolean
        Try

            ' Type 0 changes nothing and returns early. Type 1 turns off the service charge and
            ' skips exclude-VAT, 2 turns off only the service charge, and 3 only skips
            ' exclude-VAT. Flags are only ever switched off here, never back on.
            Select Case skipExcludeVATAndServicechargeType
                Case 0
                    resultText = ""
                    Return True
                Case 1
                    transDetail.TransactionDiscountDetail.IsCalculateServiceCharge = False
                    transDetail.TransactionDiscountDetail.IsSkipCalculateExcludeVAT = True
                Case 3
                    transDetail.TransactionDiscountDetail.IsSkipCalculateExcludeVAT = True
                Case 2
                    transDetail.TransactionDiscountDetail.IsCalculateServiceCharge = False
            End Select

            ' Any type other than 0, listed or not, writes the current flags to the transaction
            ' and recomputes the summary.
            POSDiscountMySQL.UpdateIsCalculateServiceChargeAndIsCalculateExcludeVATInOrderTransacion(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                                      transDetail.TransactionID, transDetail.ComputerID, _
                                                                                                      transDetail.TransactionDiscountDetail.IsCalculateServiceCharge, _
                                                                                                      transDetail.TransactionDiscountDetail.IsSkipCalculateExcludeVAT)

            transDetail.TransactionSummary = CalculateAndDisplayTransactionSummaryForTransaction(clsVariable, transDetail, False)

        Catch ex As Exception
            resultText = ex.ToString
            Return False
        End Try

        resultText = ""
        Return True
    End Function

    Public Function OtherIncome_AddOrUpdateOtherIncomeFromList(ByRef transDetail As Data_TransactionDetail, ByVal addEditIncomeList As List(Of Data_AddEditOtherIncome), ByRef resultText As String) As Boolean
        ' Pass-through; list handling and storage live in AddOrUpdateOtherIncomeListIntoDB.
        Return AddOrUpdateOtherIncomeListIntoDB(clsVariable, transDetail, addEditIncomeList, resultText)
    End Function
#End Region

#Region "Edit Order Seat No/ Group No (Add/Edit other order)"

    Public Function SetSeatNoToOrderDetail(ByVal seatID As Integer, ByVal orderID() As Integer,
                                           ByRef transDetail As Data_TransactionDetail, ByRef resultID As Integer, ByRef resultText As String) As Boolean
        ' Seat change: the group slot gets -1.
        Return SetSeatIDOrGroupNoInOrder(clsVariable, seatID, -1, orderID, transDetail, resultID, resultText)
    End Function

    Public Function SetOrderGroupNoToOrderDetail(ByVal orderGroupNo As Integer, ByVal orderID() As Integer,
                                           ByRef transDetail As Data_TransactionDetail, ByRef resultID As Integer, ByRef resultText As String) As Boolean
        ' Group change: the seat slot gets -1.
        Return SetSeatIDOrGroupNoInOrder(clsVariable, -1, orderGroupNo, orderID, transDetail, resultID, resultText)
    End Function

#End Region

#Region "Web Service Method Add/Edit Order"
    Public Function GetFastDiscountButtonAndAppliedPromotionForWebService(ByVal transID As Integer, ByVal transComID As Integer, ByRef discountButtonList As List(Of Data_DiscountButtonForMobilePOS), ByRef resultText As String) As Boolean
        ' Pass-through used for the mobile discount buttons.
        Return LoadFastDiscountButtonListWithAppliedPromotionForMobileMPOS(clsVariable, transID, transComID, discountButtonList, resultText)
    End Function

    Public Function AppliedDiscountForTransactionSummaryForWebService(ByRef transDetail As Data_TransactionDetail, ByVal promoID As Integer(), ByVal referenceNo As String(), ByVal isClearPromotionAfterApplied As Boolean, ByRef resultText As String) As Boolean
        ' The argument order differs from this method: the module function takes transDetail after
        ' the promotion arguments.
        Return CalculateDiscountModule.AppliedDiscountForTransactionSummaryForWebService(clsVariable, promoID, referenceNo, isClearPromotionAfterApplied, transDetail, resultText)
    End Function
#End Region

#Region "Redirect to Other Printer"

    Public Function RedirectPrinter_SetKDSToTemporaryPrinter(ByVal toPrinterID As Integer, ByRef resultText As String) As Boolean

        Dim authorizeStaff As New Data_POSAuthorize
        ' The current staff member must be authorized for "RedirectToOtherPrinter". The dialog may
        ' name a different authorizing staff member, and that ID is the one recorded.
        authorizeStaff = POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.StaffAutorizeThisFunction(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                                    clsUtilData.POSStaffData.iStaffID, "RedirectToOtherPrinter", _
                                                                                                    POSLanguageFunction.GetLanguageText(5, 49, "ไม่อนุญาตเปลี่ยนแปลงการตั้งค่า"), _
                                                                                                    POSLanguageFunction.GetLanguageText(5, 50, "ไม่สามารถให้เปลี่ยนแปลงการตั้งค่าเพราะท่านไม่มีสิทธิ์"), True, False, False, 4)

        ' An authorizing ID of -1 returns False with an empty resultText.
        If authorizeStaff.AuthorizeStaffID = -1 Then
            resultText = ""
            Return False
        End If

        Return clsVariable.clsPrintJobOrder.KDS_SetKDSRedirectToPrinter(authorizeStaff.AuthorizeStaffID, toPrinterID, resultText)
    End Function

    Public Function RedirectPrinter_ClearKDSTemporaryPrinter(ByRef resultText As String) As Boolean
        ' Clearing the redirect needs no authorization and is recorded under the current staff
        ' member.
        Return clsVariable.clsPrintJobOrder.KDS_ClearKDSRedirectToPrinter(clsUtilData.POSStaffData.iStaffID, resultText)
    End Function

    Public Function RedirectPrinter_IsKDSRedirectToPrinter(ByRef redirectToPrinter As Data_RedirectPrinterTo) As Boolean
        Return clsVariable.clsPrintJobOrder.KDS_IsKDSRedirectToPrinter(redirectToPrinter)
    End Function

    Public Function RedirectPrinter_GetLastKDSRedirectToPrinterID() As Integer
        Return clsVariable.clsPrintJobOrder.KDS_GetLastKDSRedirectToPrinterID()
    End Function
#End Region

#Region "Set No Customer By Quantity of Buffet Product For Buffet Shop"
    Public Sub SetNoCustomerByBuffetProductForBuffetShop(ByRef transDetail As Data_TransactionDetail)
        ' Overload for an in-memory transaction.
        AddEditDeleteModule.SetNoCustomerByBuffetProductForBuffetShop(clsVariable, transDetail)
    End Sub
    Public Sub SetNoCustomerByBuffetProductForBuffetShop(ByVal transID As Integer, ByVal transComID As Integer)
        ' Overload that works from the transaction and computer IDs alone.
        AddEditDeleteModule.SetNoCustomerByBuffetProductForBuffetShop(clsVariable, transID, transComID)
    End Sub
#End Region

#Region "Discount Promotion"
    Public Function Discount_ConvertNPromotionOrderToBonusProduct(ByRef transDetail As Data_TransactionDetail, ByVal isConvertToBonusProduct As Boolean) As Boolean
        ' When the conversion is turned off, both directions do nothing and return True.
        If clsUtilData.POSConvertNPromoToBonusProduct.IsConvertData = False Then
            Return True
        End If

        If isConvertToBonusProduct = False Then
            'Convert To Npromotion List
            Return NPromoToBonus_ConvertBonusProductBackToNPromotion(clsVariable, transDetail, True)
        End If

        Return NPromoToBonus_ConvertNPromotionOrderToBonusProduct(clsVariable, transDetail)
    End Function
#End Region

#Region "Buffet Order Link"

    Public Function Buffet_ManageOrderDataAfterPaidTransaction(ByVal transactionID As Integer, ByVal computerID As Integer, ByRef resultText As String) As Boolean
        ' Pass-through; the link rules live in the module function.
        Return Buffet_InsertOrderLinkForOrderAfterPaidTransaction(clsVariable, transactionID, computerID, resultText)
    End Function

    Public Function Buffet_ResetOrderLinkToNormalForOrderDataAfterPaidTransaction(ByVal transactionID As Integer, ByVal computerID As Integer, ByRef resultText As String) As Boolean
        Return Buffet_SetOrderLinkForOrderAfterPaidTransactionToNormalOrder(clsVariable, transactionID, computerID, resultText)
    End Function

    Public Function Buffet_CheckLinkAndOrderDiscountDetailAfterPaidTransactionAtEndDay(ByRef resultText As String) As Boolean
        Return Buffet_CheckOrderLinkAndOrderDiscountDetailForOrderAfterPaidTransactionAtEndDay(clsVariable, resultText)
    End Function

    Public Sub CheckAndReInsertMissingOrderDiscountDetailData()

        ' Uses the POS business date (date only) with this shop and computer to find the missing
        ' discount rows.
        Dim nowDateForMySQL As String = FormatDateForMySQL(clsUtilData.POSCurrentDate)

        POSDiscountMySQL.InsertMissingOrderDiscountDetail(clsVariable.POSDBUtil, clsVariable.POSConn, nowDateForMySQL, clsUtilData.POSShopID, clsUtilData.POSComputerID)


    End Sub

#End Region

#Region "Manage SCD Discount"

    Public Sub SCDDiscount_CheckTransactionForSCDDetail(ByRef transDetail As Data_TransactionDetail)
        ' Pass-through; the SCD checks live in SCDDiscountModule.
        SCDDiscountModule.CheckTransactionForSCDDetail(clsVariable, transDetail)

    End Sub

#End Region

End Class
