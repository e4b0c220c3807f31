' Copies one order from a source transaction and computer ID onto an existing target transaction,
' and includes helpers that turn the contents of a product set into order rows with display names.
' CloneOrderDetail reads four things from the source: order rows, comment links, product-set links
' and other-income rows. It writes them under the target IDs inside one serializable MySQL
' transaction, so a failure at any step rolls back every write. Order rows and other-income rows
' are each batched into a single comma-joined insert string.
' CreateListOfProductInProductSetForAddOrder loads a set's components, fills in missing prices,
' runs the shared name-preparation routine on the table and builds priced ProductOrder_Data items
' before passing the list on for commission calculation.
Imports System.Data.SqlClient
Imports pRoMiSeUtil.pRoMiSeUtil
Imports POSTypeClass
Imports POSDBSQLFront
Imports MySql.Data.MySqlClient
Imports POSRedeemPoint
Imports POSLinkToOtherSystem
Imports POSOrderProcessSQL
Imports pRoMiSeProgramProperty
Imports System.Text

Partial Module AddEditDeleteModule

    ''' <summary>
    ''' Returns False with the exception text in resultText if any database step fails; otherwise
    ''' returns whatever RefreshOrderList reports for the target. transDetail supplies the target
    ''' TransactionID, ComputerID and TableID. cloneTime is stamped on every inserted order and
    ''' other-income row, and orderStaffID is written as the ordering staff on every cloned order
    ''' row, while each row's own StaffID is kept from the source.
    ''' </summary>
    Friend Function CloneOrderDetail(ByVal clsVariable As ClassGlobalVariable, _
                                     ByVal fromTransID As Integer, _
                                     ByVal fromTransComID As Integer, _
                                     ByVal alreadySubmitCloneOrder As Boolean, _
                                     ByVal orderStaffID As Integer, _
                                     ByVal cloneTime As String, _
                                     ByRef transDetail As Data_TransactionDetail, _
                                     ByRef resultText As String) As Boolean
        ' Status written for the cloned row currently being built; it is chosen from the source
        ' row's status in the branches below.
        Dim CloneOrderStatusID As Integer

        Dim THDTable As DataTable
        Dim RestaurantDTable As DataTable
        Dim THDProdSetLinkTable As DataTable
        Dim dtOldOtherIncomeDetail As DataTable

        ' All four source reads happen before the write transaction begins, so they run outside
        ' it.
        THDTable = GetOrderDetailForCloneTransaction(clsVariable.POSDBUtil, _
                                                     clsVariable.POSConn, fromTransID, fromTransComID, FrontUtil.GetCurrentLangIDForProductName)

        RestaurantDTable = GetCommentWithPriceDetailForCloneTransaction(clsVariable.POSDBUtil, _
                                                                        clsVariable.POSConn, fromTransID, fromTransComID)

        THDProdSetLinkTable = GetProductLinkDetailForCloneTransaction(clsVariable.POSDBUtil, _
                                                                        clsVariable.POSConn, fromTransID, fromTransComID, FrontUtil.dtOrderProductSetLinkField)

        ' These rows are reinserted near the end under the target IDs, after the target's own
        ' other-income rows have been deleted.
        dtOldOtherIncomeDetail = POSManageTransaction.ListOtherIncomeDetail(clsVariable.POSDBUtil, _
                                                                            clsVariable.POSConn, fromTransID, fromTransComID, False)


        Dim hasOrderGroupID As Boolean
        ' OrderGroupID is read from source rows only when the order-detail field list has that
        ' column; otherwise 0 is written.
        hasOrderGroupID = HasFieldInDataTable(FrontUtil.dtOrderDetailField, "OrderGroupID")

        Dim i As Integer
        Dim iOrderGroupID As Integer

        Dim iPrinterStatusID As Integer
        Dim ArrSelectRow() As DataRow

        Dim strInTHD As String
        Dim strAllTHD As New StringBuilder

        Dim isAddThisTHDRowToDB As Boolean

        Dim prodSetType As Integer

        Dim conn As MySqlConnection = Nothing
        Dim tran As MySqlTransaction = Nothing

        Dim tHDDominoStr As String

        conn = clsVariable.POSConn

        ' Every write below passes tran, so the single Commit or Rollback covers all of them
        ' together on the shared POSConn connection.
        tran = conn.BeginTransaction(IsolationLevel.Serializable)
        Try
            ' Clears the target's existing other-income rows first so the cloned ones replace them
            ' rather than add to them; the rollback restores them if a later step fails.
            OtherIncomeSQL.DeleteOtherIncomeDetail(clsVariable.POSDBUtil,
                                                  clsVariable.POSConn, tran,
                                                  transDetail.TransactionID,
                                                  transDetail.ComputerID,
                                                  "")

            ' Each source order row is normalised and given a clone status and print status. Its
            ' comment and set links are then written, and unless it is one of the skipped set
            ' types it is appended to the batch string.
            For i = 0 To THDTable.Rows.Count - 1
                ' Null text fields become "" so the CStr conversions passed to the insert string
                ' do not fail on DBNull. These edits change only the in-memory table, not the
                ' source rows.
                If IsDBNull(THDTable.Rows(i)("Comment")) Then
                    THDTable.Rows(i)("Comment") = ""
                End If

                If IsDBNull(THDTable.Rows(i)("OtherFoodName")) Then
                    THDTable.Rows(i)("OtherFoodName") = ""
                End If

                If IsDBNull(THDTable.Rows(i).Item("ProductCode")) Then
                    THDTable.Rows(i).Item("ProductCode") = ""
                End If

                ' Default print status comes from the row's printer and this computer's
                ' PrintToKitchen setting; the branches below may override it.
                iPrinterStatusID = pRoMiSeUtil.pRoMiSeUtil. _
                                                           GetPrintStatus(THDTable.Rows(i)("PrinterID"), _
                                                                          FrontUtil.POSComputerProperty("PrintToKitchen"))

                Select Case THDTable.Rows(i)("OrderStatusID")
                    ' Paid rows keep their paid status and the source's own PrintStatus unchanged.
                    Case OrderStatusType.PaidOrder
                        CloneOrderStatusID = OrderStatusType.PaidOrder
                        iPrinterStatusID = THDTable.Rows(i)("PrintStatus")

                    Case Else
                        ' A clone not yet submitted gets PrintJobOrder when this computer prints
                        ' to the kitchen, and AlreadyPrintJobOrder otherwise; both listed
                        ' interface types apply the same rule.
                        If alreadySubmitCloneOrder = False Then
                            Select Case FrontUtil.POSCurrentInterface
                                Case ShopType.IsPoorProperty
                                    If FrontUtil.POSComputerProperty("PrintToKitchen") = 1 Then

                                        CloneOrderStatusID = OrderStatusType.PrintJobOrder

                                    Else
                                        CloneOrderStatusID = OrderStatusType.AlreadyPrintJobOrder

                                    End If
                                Case ShopType.IsRestaurant, ShopType.IsHotel
                                    If FrontUtil.POSComputerProperty("PrintToKitchen") = 1 Then

                                        CloneOrderStatusID = OrderStatusType.PrintJobOrder

                                    Else
                                        CloneOrderStatusID = OrderStatusType.AlreadyPrintJobOrder

                                    End If
                            End Select

                        Else
                            ' An already-submitted clone is treated as already sent to the
                            ' kitchen. A print status of zero maps to Unprint and any other value
                            ' maps to Printed.
                            CloneOrderStatusID = OrderStatusType.AlreadyPrintJobOrder
                            If iPrinterStatusID = 0 Then
                                iPrinterStatusID = PrintStatusType.Unprint
                            Else
                                iPrinterStatusID = PrintStatusType.Printed
                            End If
                        End If
                        ' Sale-closed source rows stay sale-closed whatever the branch above
                        ' chose.
                        If THDTable.Rows(i)("OrderStatusID") = OrderStatusType.SaleClosed Then
                            CloneOrderStatusID = OrderStatusType.SaleClosed
                        End If
                End Select

                ' This is the starting set type, taken from the order row; the comment-link and
                ' set-link lookups below can replace it.
                prodSetType = CInt(THDTable.Rows(i)("ProductSetType"))

                ' Filters by the numeric OrderDetailID. The cloned rows keep the source
                ' OrderDetailID values under the target transaction, so comment and set links
                ' still match their order rows.
                ArrSelectRow = RestaurantDTable. _
                    Select("OrderDetailID = " & THDTable.Rows(i)("OrderDetailID"))

                If ArrSelectRow.Length <> 0 Then
                    prodSetType = ArrSelectRow(0)("ProductSetType")

                    ' The comment link is written whether or not the order row itself is later
                    ' skipped by the set-type check.
                    POSOrderMySQL.AddNewOrderCommentLink(clsVariable.POSDBUtil,
                                                         clsVariable.POSConn,
                                                         tran,
                                                         THDTable.Rows(i)("OrderDetailID"),
                                                         transDetail.TransactionID,
                                                         transDetail.ComputerID,
                                                         ArrSelectRow(0)("ProductID"),
                                                         ArrSelectRow(0)("ProductCode"),
                                                         THDTable.Rows(i)("Amount"),
                                                         ArrSelectRow(0)("ProductSetType"),
                                                         FrontUtil.POSShopID,
                                                         ArrSelectRow(0)("OrderLinkID"))
                End If

                ArrSelectRow = THDProdSetLinkTable. _
                    Select("OrderDetailID = " & THDTable.Rows(i)("OrderDetailID"))

                ' When a set-link row exists, a type of 0 becomes ProductLink, and any other value
                ' is reset to the order row's own ProductSetType, discarding the comment row's
                ' type. Example: order row 0 and comment row 5 give 5, which is not 0, so it is
                ' reset to 0 and the row is written with 0.
                If ArrSelectRow.Length <> 0 Then
                    If prodSetType = 0 Then
                        prodSetType = OrderProductSetType.ProductLink
                    Else
                        prodSetType = THDTable.Rows(i)("ProductSetType")
                    End If

                    ' Like the comment link, this is written before the skip check, so skipped
                    ' rows still get their set link.
                    POSOrderMySQL.AddNewProductSetLink(clsVariable.POSDBUtil, _
                                                       clsVariable.POSConn, _
                                                       tran, _
                                                       THDTable.Rows(i)("OrderDetailID"), _
                                                       transDetail.TransactionID, _
                                                       transDetail.ComputerID, _
                                                       THDTable.Rows(i)("ProductID"), _
                                                       ArrSelectRow(0)("CommissionPrice"), _
                                                       ArrSelectRow(0)("CommissionPriceVAT"), _
                                                       ArrSelectRow(0)("PGroupID"), _
                                                       ArrSelectRow(0)("SetGroupNo"), _
                                                       ArrSelectRow(0)("OrderLinkID"), _
                                                       ArrSelectRow(0)("AmountInFlexiblePerUnit"), _
                                                       True, _
                                                       FrontUtil.dtOrderProductSetLinkField)
                    '20090302
                End If

                '#Region "Use old code in version 48"
                Select Case prodSetType

                    ' These two set types are left out of the order-detail batch only; their links
                    ' above have already been written.
                    Case 14, 16 ' Promotion rows are not added

                        isAddThisTHDRowToDB = False

                    Case Else ' Normal Product
                        isAddThisTHDRowToDB = True

                End Select

                If isAddThisTHDRowToDB Then
                    If hasOrderGroupID Then
                        ' Guarded by the field-list check above, so a source table without this
                        ' column is never read here.
                        iOrderGroupID = THDTable.Rows(i).Item("OrderGroupID")
                    Else
                        iOrderGroupID = 0
                    End If

                    ' A null or empty printer becomes -1, so the printer value passed to
                    ' GenerateStringForAddOrder is never DBNull or empty.
                    If IsDBNull(THDTable.Rows(i).Item("PrinterID")) Then
                        THDTable.Rows(i).Item("PrinterID") = ""
                    End If

                    If THDTable.Rows(i).Item("PrinterID") = "" Then
                        THDTable.Rows(i).Item("PrinterID") = -1 '20090723
                    End If

                    'Update on 20100202 to track order status date time
                    strInTHD = GenerateStringForAddOrder(CInt(THDTable.Rows(i)("OrderDetailID")), _
                                                         transDetail.TransactionID, _
                                                         transDetail.ComputerID, _
                                                         CInt(THDTable.Rows(i)("ProductID")), _
                                                         CDbl(THDTable.Rows(i)("Amount")), _
                                                         CDec(THDTable.Rows(i)("RetailPrice")), _
                                                         CDec(THDTable.Rows(i)("Price")), _
                                                         CDec(THDTable.Rows(i)("MinimumPrice")), _
                                                         CInt(THDTable.Rows(i)("DiscountAllow")), _
                                                         CInt(THDTable.Rows(i)("VATType")), _
                                                         prodSetType, _
                                                         CStr(THDTable.Rows(i)("Comment")), _
                                                         CInt(THDTable.Rows(i)("PromotionPriceID")), _
                                                         CInt(THDTable.Rows(i)("PromotionNPriceID")), _
                                                         CStr(THDTable.Rows(i)("OtherFoodName")), _
                                                         CInt(THDTable.Rows(i)("OtherProductGroupID")), _
                                                         THDTable.Rows(i)("PrinterID"), _
                                                         CInt(THDTable.Rows(i)("PrintGroup")), _
                                                         CloneOrderStatusID, _
                                                         CInt(THDTable.Rows(i)("SaleMode")), _
                                                         CInt(THDTable.Rows(i)("HasServiceCharge")), _
                                                         iPrinterStatusID, _
                                                         orderStaffID, _
                                                         FrontUtil.POSComputerID, _
                                                         transDetail.TableID, _
                                                         CInt(THDTable.Rows(i)("StaffID")), _
                                                         iOrderGroupID, _
                                                         cloneTime, _
                                                         CInt(THDTable.Rows(i).Item("ProductTotalPriceRoundingType")), FrontUtil.dtOrderDetailField) & ", "
                    ' Each generated string ends with ", ", so two rows A and B build "A, B, ";
                    ' the trim below removes the last separator.
                    strAllTHD.Append(strInTHD)

                End If
            Next

            tHDDominoStr = strAllTHD.ToString()

            If tHDDominoStr <> "" Then
                ' Drops the trailing ", " so "A, B, " becomes "A, B". An empty builder means the
                ' source had no rows or every row was skipped, and then no insert runs.
                tHDDominoStr = Mid(tHDDominoStr, 1, Len(tHDDominoStr) - 2)

                ' One insert writes all cloned order rows. The discount, voucher-payment and
                ' per-product discount copies that follow read from the source IDs and write under
                ' the target IDs on the same tran.
                POSOrderMySQL.AddNewOrderDetail(clsVariable.POSDBUtil, _
                                           clsVariable.POSConn, tran, _
                                           tHDDominoStr, FrontUtil.dtOrderDetailField)

            End If

            '20151210 add order discount
            POSOrderMySQL.CloneDiscountDetailFromOrderTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, tran, fromTransID, fromTransComID, transDetail.TransactionID, transDetail.ComputerID)

            '20150323
            POSOrderMySQL.ClonePayByVoucherFront(clsVariable.POSDBUtil, clsVariable.POSConn, tran, fromTransID, fromTransComID, transDetail.TransactionID, transDetail.ComputerID)

            '20161022
            POSOrderMySQL.CloneEachProductOtherDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, tran, fromTransID, fromTransComID, transDetail.TransactionID, transDetail.ComputerID)

            Dim ioldAmount As Decimal

            Dim otherIncomeVoidDate As String
            ' A fresh builder keeps the order strings built above out of the other-income batch.
            strAllTHD = New StringBuilder

            ' Other-income rows are cloned with their original IncomeDetailID and status,
            ' including any void details.
            For i = 0 To dtOldOtherIncomeDetail.Rows.Count - 1
                If IsDBNull(dtOldOtherIncomeDetail.Rows(i)("VoidDateTime")) Then
                    ' A missing void time is passed as the text NULL rather than a formatted date;
                    ' a present one is formatted for MySQL first.
                    otherIncomeVoidDate = "NULL"
                Else
                    otherIncomeVoidDate = FormatDateTimeForMySQL(dtOldOtherIncomeDetail.Rows(i)("VoidDateTime"))
                End If

                If IsDBNull(dtOldOtherIncomeDetail.Rows(i)("IncomeNote")) Then
                    dtOldOtherIncomeDetail.Rows(i)("IncomeNote") = ""
                End If

                If IsDBNull(dtOldOtherIncomeDetail.Rows(i)("VoidNote")) Then
                    dtOldOtherIncomeDetail.Rows(i)("VoidNote") = ""
                End If

                ' If IncomeAmount cannot convert to Decimal, for example when it is DBNull, the
                ' amount falls back to 1.
                Try
                    ioldAmount = dtOldOtherIncomeDetail.Rows(i)("IncomeAmount")
                Catch ex As Exception
                    ioldAmount = 1
                End Try

                ' Apart from the amount and void date, row values are passed as read, after the
                ' two note fields had their nulls replaced with "".
                strInTHD = OtherIncomeSQL.StringForInsertOtherIncomeDetail(FrontUtil.dtOtherIncomeField,
                          transDetail.TransactionID, transDetail.ComputerID,
                          dtOldOtherIncomeDetail.Rows(i)("IncomeDetailID"),
                          dtOldOtherIncomeDetail.Rows(i)("IncomeTypeID"),
                         ioldAmount,
                          dtOldOtherIncomeDetail.Rows(i)("Income"),
                          dtOldOtherIncomeDetail.Rows(i)("IncomeVAT"),
                          dtOldOtherIncomeDetail.Rows(i)("VATType"),
                         dtOldOtherIncomeDetail.Rows(i)("IncomePercent"),
                         dtOldOtherIncomeDetail.Rows(i)("IncomeNote"),
                         dtOldOtherIncomeDetail.Rows(i)("IncomeStatus"),
                         dtOldOtherIncomeDetail.Rows(i)("VoidStaffID"),
                          otherIncomeVoidDate,
                         dtOldOtherIncomeDetail.Rows(i)("VoidNote"),
                         cloneTime) & ", "

                strAllTHD.Append(strInTHD)
            Next

            tHDDominoStr = strAllTHD.ToString()

            If tHDDominoStr <> "" Then
                ' Same trailing-separator trim as for the order batch; the insert is skipped when
                ' the source had no other-income rows.
                tHDDominoStr = Mid(tHDDominoStr, 1, Len(tHDDominoStr) - 2)

                OtherIncomeSQL.InsertOtherIncomeDetail(clsVariable.POSDBUtil,
                                                    clsVariable.POSConn, tran,
                                                    FrontUtil.dtOtherIncomeField, tHDDominoStr)

            End If

            ' Commit is reached only after the delete and every insert above have succeeded.
            tran.Commit()
        Catch ex As Exception
            ' Any failure above, including one inside the loops, undoes the delete and all
            ' inserts; resultText receives the full exception text, stack trace included.
            tran.Rollback()
            resultText = ex.ToString
            Return False
        End Try

        ' Reached only after a successful commit; the refresh's Boolean result is returned as it
        ' is.
        Return RefreshTransactionModule.RefreshOrderList(clsVariable, True, True, transDetail)
        '#End Region

    End Function


#Region "Function"

    ''' <summary>
    ''' Fills ProductScreenName and the three alternate name columns for each row, then applies the
    ''' sale-mode text as a prefix or suffix. The table must already have ProductName and
    ''' ProductName1, plus a ProductName&lt;n&gt; column for any language value other than 0 or 2,
    ''' because only ProductScreenName, ProductName2 and ProductName3 are added when missing.
    ''' </summary>
    Friend Sub PrepareDataForEachProductNameColumnInOrderDataTable(ByVal saleMode As Integer, ByRef dtProductData As DataTable)
        Dim langShown As Integer = FrontUtil.POSLangIDForProductNameIn2dScreen
        Dim iField As String

        ' Language 0 or 2 shows ProductName; any other value n shows the column ProductName
        ' followed by n, so 1 gives ProductName1 and 3 gives ProductName3.
        Select Case langShown
            Case 0, 2
                iField = "ProductName"
            Case Else
                iField = "ProductName" & langShown
        End Select

        If Not dtProductData.Columns.Contains("ProductScreenName") Then
            dtProductData.Columns.Add("ProductScreenName", Type.GetType("System.String"))
        End If

        If Not dtProductData.Columns.Contains("ProductName2") Then
            dtProductData.Columns.Add("ProductName2", Type.GetType("System.String"))
        End If

        If Not dtProductData.Columns.Contains("ProductName3") Then
            dtProductData.Columns.Add("ProductName3", Type.GetType("System.String"))
        End If

        Dim i As Integer
        Dim strSaleModePrefix As String
        Dim j As Integer

        For i = 0 To dtProductData.Rows.Count - 1
            If IsDBNull(dtProductData.Rows(i).Item("ProductName")) Then
                dtProductData.Rows(i).Item("ProductName") = ""
            End If

            If IsDBNull(dtProductData.Rows(i).Item("ProductName1")) Then
                dtProductData.Rows(i).Item("ProductName1") = ""
            End If

            If IsDBNull(dtProductData.Rows(i).Item("ProductName2")) Then
                dtProductData.Rows(i).Item("ProductName2") = ""
            End If

            If IsDBNull(dtProductData.Rows(i).Item("ProductName3")) Then
                dtProductData.Rows(i).Item("ProductName3") = ""
            End If

            ' Blank alternate names fall back to the base name, so after this block none of
            ' ProductName1 to ProductName3 is empty unless ProductName is.
            If dtProductData.Rows(i).Item("ProductName1") = "" Then
                dtProductData.Rows(i).Item("ProductName1") = dtProductData.Rows(i).Item("ProductName")
            End If

            If dtProductData.Rows(i).Item("ProductName2") = "" Then
                dtProductData.Rows(i).Item("ProductName2") = dtProductData.Rows(i).Item("ProductName")
            End If

            If dtProductData.Rows(i).Item("ProductName3") = "" Then
                dtProductData.Rows(i).Item("ProductName3") = dtProductData.Rows(i).Item("ProductName")
            End If

            ' Copied after the fallbacks, so the screen name is the chosen language's text, or the
            ' base name when that language's text was blank.
            dtProductData.Rows(i).Item("ProductScreenName") = dtProductData.Rows(i).Item(iField)

            ' Normal sale mode leaves names unchanged. Other modes search the shop sale-mode table
            ' for their row, once for each product row.
            Select Case saleMode
                Case SaleModeType.SaleModeNormal

                Case Else
                    For j = 0 To FrontUtil.POSShopSaleModeProperty.Rows.Count - 1
                        If FrontUtil.POSShopSaleModeProperty(j)("SaleModeID") = saleMode Then
                            If Not IsDBNull(FrontUtil.POSShopSaleModeProperty(j)("PrefixText")) Then
                                strSaleModePrefix = FrontUtil.POSShopSaleModeProperty(j)("PrefixText")
                            Else
                                strSaleModePrefix = ""
                            End If

                            ' A null or empty prefix stops the search and leaves this row's names
                            ' unchanged.
                            If strSaleModePrefix = "" Then
                                Exit For
                            End If

                            'Update on 20080607
                            If FrontUtil.POSShopSaleModeProperty(j)("PositionPrefix") = 0 Then
                                dtProductData.Rows(i).Item("ProductName") = strSaleModePrefix & dtProductData.Rows(i).Item("ProductName")
                                dtProductData.Rows(i).Item("ProductScreenName") = strSaleModePrefix & dtProductData.Rows(i).Item("ProductScreenName")
                                dtProductData.Rows(i).Item("ProductName1") = strSaleModePrefix & dtProductData.Rows(i).Item("ProductName1")
                                dtProductData.Rows(i).Item("ProductName2") = strSaleModePrefix & dtProductData.Rows(i).Item("ProductName2")
                                dtProductData.Rows(i).Item("ProductName3") = strSaleModePrefix & dtProductData.Rows(i).Item("ProductName3")
                            Else
                                dtProductData.Rows(i).Item("ProductName") = dtProductData.Rows(i).Item("ProductName") & strSaleModePrefix
                                dtProductData.Rows(i).Item("ProductScreenName") = dtProductData.Rows(i).Item("ProductScreenName") & strSaleModePrefix
                                dtProductData.Rows(i).Item("ProductName1") = dtProductData.Rows(i).Item("ProductName1") & strSaleModePrefix
                                dtProductData.Rows(i).Item("ProductName2") = dtProductData.Rows(i).Item("ProductName2") & strSaleModePrefix
                                dtProductData.Rows(i).Item("ProductName3") = dtProductData.Rows(i).Item("ProductName3") & strSaleModePrefix
                            End If

                            ' Only the first matching sale-mode row is applied.
                            Exit For
                        End If
                    Next
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Returns one ProductOrder_Data for each component of the product set. Quantities are scaled
    ''' by the number of sets ordered, and the set's own price and VAT type go to
    ''' CalculateCommissionInProductSet once the list is complete. Components carry ProductPrice 0
    ''' and ProductSetType -1, with discount, promotion and service charge all set to 0.
    ''' </summary>
    Private Function CreateListOfProductInProductSetForAddOrder(ByVal clsVariable As ClassGlobalVariable,
                                                                ByVal selProductSetID As Integer,
                                                                ByVal selProductSetPrice As Decimal,
                                                                ByVal selProductSetVATType As Integer,
                                                                ByVal selSaleDate As Date,
                                                                ByVal selSaleMode As Integer,
                                                                ByVal selProductSetAmount As Decimal) As List(Of ProductOrder_Data)
        '//Create selected product in product set detail and insert into order detail
        Dim i As Integer

        Dim dt As DataTable
        Dim dtProdPrice As DataTable

        Dim prodData As ProductOrder_Data

        Dim result As New List(Of ProductOrder_Data)

        ' Formatted once and reused by every fallback price lookup below.
        Dim newSqlDate As String = FormatDateForMySQL(selSaleDate)

        dt = POSProductSQL.GetProductInProductSet(clsVariable.POSDBUtil,
                                                  clsVariable.POSConn,
                                                  selProductSetID, selSaleDate, selSaleMode)

        '//Check if saleMode <> 1 and no Product link found
        ' If this is the case then find Product link for sale mode 1
        Select Case selSaleMode
            Case SaleModeType.SaleModeNormal

            ' For a non-normal sale mode that returns no components, the set's components for
            ' normal sale mode are used instead.
            Case Else
                If dt.Rows.Count = 0 Then
                    dt = POSProductSQL.GetProductInProductSet(clsVariable.POSDBUtil,
                                                              clsVariable.POSConn,
                                                              selProductSetID, selSaleDate, SaleModeType.SaleModeNormal)
                End If
        End Select

        ' In a sale mode other than 1, components still missing a price take the main price for
        ' sale mode 1 on the sale date. If none is found the price stays null and becomes 0 below.
        If selSaleMode <> 1 Then
            For i = 0 To dt.Rows.Count - 1
                If IsDBNull(dt.Rows(i)("ProductPrice")) Then
                    dtProdPrice = POSProductSQL.GetProductMainPrice(clsVariable.POSDBUtil,
                                                                    clsVariable.POSConn,
                                                                    CInt(dt.Rows(i)("ProductID")), 1,
                                                                    newSqlDate)
                    If dtProdPrice.Rows.Count <> 0 Then
                        dt.Rows(i)("ProductPrice") = dtProdPrice.Rows(0)("ProductPrice")
                    End If
                End If
            Next
        End If

        ' Names get the selected sale mode's text even when the components came from the
        ' normal-mode fallback.
        PrepareDataForEachProductNameColumnInOrderDataTable(selSaleMode, dt)

        For i = 0 To dt.Rows.Count - 1
            If IsDBNull(dt.Rows(i).Item("ProductPrice")) Then
                dt.Rows(i).Item("ProductPrice") = 0
            End If
            If IsDBNull(dt.Rows(i).Item("ProductName")) Then
                dt.Rows(i).Item("ProductName") = ""
            End If

            ' Amount is the component quantity times the number of sets, so 2 per set with 3 sets
            ' gives 6. ProductPrice is 0 while RetailPrice keeps the component's own price, which
            ' also feeds the minimum-price calculation.
            prodData = New ProductOrder_Data

            With prodData
                '//Amount
                '//ProductSetPrice
                .Amount = dt.Rows(i).Item("ProductAmount") * selProductSetAmount
                .ProductPrice = 0

                '//RetailPrice
                .RetailPrice = dt.Rows(i).Item("ProductPrice")

                '//MinimumPrice
                .MinimumPrice = CalculateDiscountModule.GetProductMinimumPrice(dt.Rows(i).Item("ProductPrice"),
                                                                               dt.Rows(i).Item("LimitDiscountPercent"),
                                                                               dt.Rows(i).Item("LimitDiscountAmount"))
                '//ProductID
                .ProductID = dt.Rows(i).Item("ProductID")

                '//ProductCode
                .ProductCode = dt.Rows(i).Item("ProductCode")

                '//ProductName
                .ProductName = dt.Rows(i).Item("ProductName")

                ' Name fields come from the prepared table, so they already include the language
                ' fallbacks and any sale-mode text.
                .ProductScreenName = dt.Rows(i).Item("ProductScreenName")
                .ProductName1 = dt.Rows(i).Item("ProductName1")
                .ProductName2 = dt.Rows(i).Item("ProductName2")
                .ProductName3 = dt.Rows(i).Item("ProductName3")

                '//VAT type
                .VATType = dt.Rows(i).Item("VATType")

                '//DiscountAllow
                .DiscountAllow = 0

                '//PromotionNID
                .PromotionNID = 0

                '//PromotionID
                .PromotionID = 0

                '//HasServiceCharge
                .HasServiceCharge = 0

                '//PrinterID
                .PrinterID = dt.Rows(i).Item("PrinterID")

                '//ProductSetType
                .ProductSetType = -1

                '//SaleMode
                .SaleMode = selSaleMode

                '//PrintStatus
                .PrintStatus = GetPrintStatus(.PrinterID, FrontUtil.POSComputerProperty("PrintToKitchen"))

                '//OrderStatus
                If FrontUtil.POSComputerProperty("PrintToKitchen") = 1 Then
                    ' Order status follows this computer's PrintToKitchen setting, the same rule
                    ' used for unsubmitted clones.
                    .OrderStatus = OrderStatusType.PrintJobOrder
                Else
                    .OrderStatus = OrderStatusType.AlreadyPrintJobOrder
                End If
            End With

            result.Add(prodData)
        Next i

        ' Called after the loop, so it receives every component at once along with the set's price
        ' and VAT type.
        Call CalculateCommissionInProductSet(selProductSetPrice, selProductSetVATType, result)

        Return result
    End Function
#End Region
End Module
