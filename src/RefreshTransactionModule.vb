' Rebuilds the in-memory state of a sales transaction from the database. It loads order rows into
' Data_OrderDetail entries, recalculates promotions and discounts, and produces a summary of
' totals, VAT, service charge and display lines. RefreshOrderList is the usual entry point: it
' fills transDetail.OrderList through InsertOrderIntoOrderList, then either computes the summary
' directly or goes through RefreshDiscountPrice. RefreshDiscountPrice resets the price-calculation
' table, runs N-promotion and auto-coupon calculation, applies discounts and ends with the
' summary. CalculateAndDisplayTransactionSummaryForTransaction hands per-order price rows to
' GenerateTransactionSummary, which also writes exclude-VAT and service-charge values back to the
' transaction. Most steps read global POS settings and update the ByRef transDetail, and several
' wrap their database work in retry loops that log every failure through InsertErrorDetail.
Imports FrontUtil
Imports pRoMiSeUtil.pRoMiSeUtil
Imports pRoMiSeProgramProperty.ProgramPropertyFunction
Imports POSTypeClass
Imports FrontUtil.clsUtilData
Imports POSDBSQLFront.POSManageTransaction
Imports POSDBSQLFront.POSManagePriceAndDiscountSQL
Imports POSDBSQLFront.POSUtilSQL

Module RefreshTransactionModule
    ''' <summary>
    ''' Works in two phases, each in its own retry loop. A failed phase is retried, and the function
    ''' returns False on the third failure of that phase: the count goes 1, 2, then 3, and 3 &gt; 2
    ''' ends it. True means both the order list and the summary or discount step finished.
    ''' </summary>
    Friend Function RefreshOrderList(ByVal clsVariable As ClassGlobalVariable, ByVal refreshDiscountDetail As Boolean, ByVal reCalculateDiscount As Boolean, ByRef transDetail As Data_TransactionDetail) As Boolean
        If POSSaveToLogFile Then WriteDataToLogFile("Start Get Current OrderDetail", "")

        '1. Get Order Detail From Database and Insert It into List
        Dim bComplete As Boolean = False
        Dim dtOrders As New DataTable
        Dim intCount As Integer = 0

        Do While bComplete = False
            Try
                ' The empty string is the order-ID filter; an empty filter loads every order of
                ' the transaction. POSDisplayOrderAtEndOfList and the language IDs shape which
                ' product names and which row order come back.
                dtOrders = GetCurrentOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, "", POSComputerID, POSDisplayOrderAtEndOfList, GetCurrentLangIDForProductName, POSLangIDForProductNameIn2dScreen, dtProductField)
                bComplete = True
            Catch ex As Exception
                intCount = intCount + 1
                Dim strError As String = "Error At RefreshOrderList - GetCurrentOrderDetail For TransactionID = " & transDetail.TransactionID & ", ComputerID = " & transDetail.ComputerID & ":" & ex.ToString
                InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, strError)

                If intCount > 2 Then
                    Return False
                End If
            End Try
        Loop

        ' Passes isClearDataInOrderList True so the list is rebuilt from scratch on every refresh
        ' and entries for deleted orders disappear. InsertOrderIntoOrderList adds columns to
        ' dtOrders, so it must get a freshly loaded table, as it does here; a second call on the
        ' same table would fail on duplicate column names.
        InsertOrderIntoOrderList(clsVariable, transDetail.TransactionDiscountDetail.CalculateDiscountFrom, transDetail.TransactionID, transDetail.ComputerID, dtOrders, False, True, transDetail.OrderList)

        If POSSaveToLogFile Then WriteDataToLogFile("Finish Get Current OrderDetail", "")

        '2. Get Summary and Calculate Discount
        bComplete = False
        intCount = 0
        Do While bComplete = False
            Try
                ' With neither flag set, only the summary is recomputed, with the missing-row
                ' check on, plus other income. Otherwise RefreshDiscountPrice does both itself. It
                ' has its own five-attempt loop and rethrows on the last failure, so one failure
                ' counted here can stand for five inner attempts; the worst case is fifteen runs.
                If refreshDiscountDetail = False And reCalculateDiscount = False Then
                    transDetail.TransactionSummary = CalculateAndDisplayTransactionSummaryForTransaction(clsVariable, transDetail, True)

                    ' Other income is refreshed only when the other-income settings table has
                    ' rows, and only after the summary exists. RefreshDiscountPrice applies the
                    ' same rule.
                    If POSOtherIncomeSetting.Rows.Count <> 0 Then
                        RefreshOtherIncomeList(clsVariable, transDetail)
                    End If

                Else
                    RefreshDiscountPrice(clsVariable, refreshDiscountDetail, reCalculateDiscount, transDetail)
                End If
                bComplete = True

            Catch ex As Exception
                intCount = intCount + 1
                Dim strError As String = "Error At RefreshOrderList - Get Discount/ Summary For TransactionID = " & transDetail.TransactionID & ", ComputerID = " & transDetail.ComputerID & ":" & ex.ToString
                InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, strError)

                If intCount > 2 Then
                    Return False
                End If
            End Try
        Loop

        Return True

    End Function

    ''' <summary>
    ''' Adds SeatName, OrderGroupName and OrderGroupShortName string columns to dtOrder and fills
    ''' them from lookup tables. The table must not already contain these columns, or Columns.Add
    ''' throws. Rows with no match keep empty strings, never DBNull, so display code can concatenate
    ''' the values directly.
    ''' </summary>
    Friend Sub SetSeatAndOrderGroupNoForOrderDataTable(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer, ByVal transComID As Integer, ByRef dtOrder As DataTable)
        Dim dtSeatName As DataTable
        Dim dtOrderGroupNo As DataTable
        Dim updateMissingOrderGroupID As Boolean

        ' The seat lookup is loaded only when seats are assigned at ordering. Otherwise an empty
        ' table makes the Rows.Count test below skip every seat lookup.
        If POSAssignSeatWhenOrder = True Then
            dtSeatName = POSDBSQLFront.POSManageTransaction.GetSeatName(clsVariable.POSDBUtil, clsVariable.POSConn, 0)
        Else
            dtSeatName = New DataTable
        End If

        ' Group names are looked up only when the order-detail field list contains OrderGroupID.
        ' When the field is absent, the loop never reads that column, so order tables without it
        ' still pass through.
        updateMissingOrderGroupID = HasFieldInDataTable(dtOrderDetailField, "OrderGroupID")
        If POSAssignGroupNoWhenOrder = True Then
            If updateMissingOrderGroupID = True Then
                dtOrderGroupNo = POSDBSQLFront.POSManageTransaction.GetOrderGroupNoMapping(clsVariable.POSDBUtil, clsVariable.POSConn, 0)
            Else
                dtOrderGroupNo = New DataTable
            End If
        Else
            dtOrderGroupNo = New DataTable
        End If

        ' The three columns are added before the loop because each row must be given a value
        ' before any lookup runs.
        dtOrder.Columns.Add("SeatName", Type.GetType("System.String"))
        dtOrder.Columns.Add("OrderGroupName", Type.GetType("System.String"))
        dtOrder.Columns.Add("OrderGroupShortName", Type.GetType("System.String"))

        Dim i, j As Integer
        Dim rSelect() As DataRow
        Dim intGroupNoID As Integer

        For i = 0 To dtOrder.Rows.Count - 1
            ' Every row is first set to empty strings, so a failed or skipped lookup still leaves
            ' a usable value for GetDisplayProductNameFromOrderDataTable.
            dtOrder.Rows(i).Item("SeatName") = ""
            dtOrder.Rows(i).Item("OrderGroupName") = ""
            dtOrder.Rows(i).Item("OrderGroupShortName") = ""

            '1. Set SeatName
            If dtOrder.Rows(i).Item("StaffID") <> 0 And dtSeatName.Rows.Count > 0 Then
                ' StaffID is matched against SeatID. A zero StaffID skips the lookup. The filter
                ' string is built by concatenation, so the value must be numeric, and only the
                ' first matching seat is used. A null SeatName leaves the empty string.
                rSelect = dtSeatName.Select("SeatID = " & dtOrder.Rows(i).Item("StaffID"))
                If rSelect.Length > 0 Then
                    If Not IsDBNull(rSelect(0).Item("SeatName")) Then dtOrder.Rows(i).Item("SeatName") = rSelect(0).Item("SeatName")
                End If
            End If

            '2. Set OrderGroupName and OrderGroupShortName
            If updateMissingOrderGroupID = True Then
                ' Same pattern for groups: OrderGroupID is matched against GroupNo. Zero, no
                ' matching row or null name columns all leave the empty strings set above. The two
                ' name columns are copied separately, so one can be filled while the other stays
                ' empty.
                If dtOrder.Rows(i).Item("OrderGroupID") <> 0 And dtOrderGroupNo.Rows.Count > 0 Then
                    intGroupNoID = dtOrder.Rows(i).Item("OrderGroupID")
                    rSelect = dtOrderGroupNo.Select("GroupNo = " & dtOrder.Rows(i).Item("OrderGroupID"))
                    If rSelect.Length > 0 Then
                        If Not IsDBNull(rSelect(0).Item("GroupNoName")) Then dtOrder.Rows(i).Item("OrderGroupName") = rSelect(0).Item("GroupNoName")
                        If Not IsDBNull(rSelect(0).Item("GroupNoShortName")) Then dtOrder.Rows(i).Item("OrderGroupShortName") = rSelect(0).Item("GroupNoShortName")
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Prefixes the product name with group and seat. Example: group "A", seat "3", product "Tea"
    ''' gives "A-3 Tea"; seat only gives "3 Tea"; neither gives "Tea". Each part is read only when
    ''' its assign-when-order flag is on, and then the columns added by
    ''' SetSeatAndOrderGroupNoForOrderDataTable must exist.
    ''' </summary>
    Friend Function GetDisplayProductNameFromOrderDataTable(ByVal clsVariable As ClassGlobalVariable, ByVal rOrder As DataRow) As String
        Dim strName As String = rOrder.Item("ProductName")
        Dim seatNo, groupNo As String

        If POSAssignGroupNoWhenOrder = True Then
            groupNo = rOrder.Item("OrderGroupShortName")
        Else
            groupNo = ""
        End If

        If POSAssignSeatWhenOrder = True Then
            seatNo = rOrder.Item("SeatName")
        Else
            seatNo = ""
        End If

        If groupNo <> "" And seatNo <> "" Then groupNo = groupNo & "-"
        groupNo = groupNo & seatNo
        If groupNo <> "" Then groupNo = groupNo & " "
        Return groupNo & strName
    End Function

    ''' <summary>
    ''' Builds the same prefix from an order entry but does not check the assign flags. The loaders
    ''' in this module store empty strings when no seat or group is found, so a missing part just
    ''' drops out. Example: group "" and seat "5" give "5 " before the name.
    ''' </summary>
    Friend Function GetDisplayProductNameFromData_OrderDetail(ByVal clsVariable As ClassGlobalVariable, ByVal oData As Data_OrderDetail) As String
        Dim strName As String = oData.szProductName
        Dim seatNo, groupNo As String

        groupNo = oData.szGroupNoShortName
        seatNo = oData.szSeatNo
        If groupNo <> "" And seatNo <> "" Then groupNo = groupNo & "-"
        groupNo = groupNo & seatNo
        If groupNo <> "" Then groupNo = groupNo & " "

        Return groupNo & strName
    End Function

    ''' <summary>
    ''' Turns an order DataTable into entries of orderList. The table itself is changed: seat and
    ''' group columns and IsProductInSetWithPrice are added, and set prices may be rewritten.
    ''' RefreshOrderList and RefreshDepositOrderList both use it. isAddAtBeginList is passed
    ''' unchanged to each add call.
    ''' </summary>
    Friend Sub InsertOrderIntoOrderList(ByVal clsVariable As ClassGlobalVariable, ByVal calDiscountFrom As CalculateDiscountProductBy, ByVal transID As Integer, ByVal transComID As Integer, ByVal dtOrder As DataTable, ByVal isAddAtBeginList As Boolean, ByVal isClearDataInOrderList As Boolean, ByRef orderList As List(Of Data_OrderDetail))
        SetSeatAndOrderGroupNoForOrderDataTable(clsVariable, transID, transComID, dtOrder)

        Dim i, j As Integer
        Dim foodPrice, componentAmountRatio, preNPromoFoodPrice As Decimal
        Dim productName As String
        Dim vatable As Integer
        Dim comment As String
        Dim processStatus As Integer
        Dim isProductInSetWithPrice As Boolean
        Dim submitDateTime As Date
        Dim productTotalPriceRoundingType As RoundType

        Dim dtJobOrder As DataTable
        Dim rSelect() As DataRow

        ' The job-order rows for the whole transaction are read once here; each order row looks up
        ' its own entry later with Select.
        If POSJobOrderToDBFeature <> 0 Then
            dtJobOrder = POSOrderMySQL.GetPrintJobOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, "", True)
        Else
            dtJobOrder = New DataTable
        End If
        ' The column starts as DBNull for every row and is set to 1 only for child rows that carry
        ' their own price.
        dtOrder.Columns.Add("IsProductInSetWithPrice", Type.GetType("System.Int32"))

        '---------------------------------- Calculate Product In Product Set ----------------------------------
        If POSDisplayPriceAtProductSetParent = True Then
            ' First pass for set types 1, 6 and 7: the prices of non-comment children linked by
            ' OrderLinkID are added to the parent, scaled to one parent unit. Example: parent
            ' Amount 2, child Amount 4 and Price 10 give a ratio of 2, so the parent Price grows
            ' by 20. A parent with Amount 0 is skipped, which avoids dividing by zero.
            For i = 0 To dtOrder.Rows.Count - 1
                Select Case dtOrder.Rows(i).Item("ProductSetType")
                    Case 1, 6, 7
                        'Add price to Parent Item
                        rSelect = dtOrder.Select("OrderLinkID = " & dtOrder.Rows(i).Item("OrderID") & " AND IsComment = 0 ")

                        For j = 0 To rSelect.Length - 1
                            If dtOrder.Rows(i).Item("Amount") <> 0 Then
                                ' The ratio is the child quantity per parent unit. Price,
                                ' RetailPrice and TotalPrice are each scaled by it, so all three
                                ' parent columns stay consistent.
                                componentAmountRatio = CDec(rSelect(j).Item("Amount") / dtOrder.Rows(i).Item("Amount"))
                                dtOrder.Rows(i).Item("Price") = dtOrder.Rows(i).Item("Price") + (rSelect(j).Item("Price") * (componentAmountRatio))
                                dtOrder.Rows(i).Item("RetailPrice") = dtOrder.Rows(i).Item("RetailPrice") + (rSelect(j).Item("RetailPrice") * componentAmountRatio)
                                dtOrder.Rows(i).Item("TotalPrice") = dtOrder.Rows(i).Item("TotalPrice") + (rSelect(j).Item("TotalPrice") * componentAmountRatio)
                                ' A child with its own price is flagged so that it later gets
                                ' isProductInSetWithPrice True.
                                If rSelect(j).Item("Price") <> 0 Then rSelect(j).Item("IsProductInSetWithPrice") = 1
                            End If
                        Next
                End Select
            Next

            ' Second pass zeroes the prices of set types -1 and -6 after their value has been
            ' added to the parent, so the parent shows the combined price and the children show 0.
            ' The passes must stay in this order: the first reads child prices before they are
            ' cleared and sets the with-price flag from them.
            For i = 0 To dtOrder.Rows.Count - 1
                Select Case dtOrder.Rows(i).Item("ProductSetType")
                    Case -1, -6
                        dtOrder.Rows(i).Item("Price") = 0
                        dtOrder.Rows(i).Item("RetailPrice") = 0
                        dtOrder.Rows(i).Item("TotalPrice") = 0
                End Select
            Next
        End If

        'Check BeginOrderList_IsClearDataInList in case that found all order from ConfirmMenuSet then clear data in order list
        If isClearDataInOrderList = True Then
            ' A new list is assigned through the ByRef parameter, so the caller receives it and
            ' the previous list object is left untouched. When the flag is False, entries are
            ' added to the existing list.
            orderList = New List(Of Data_OrderDetail)
        End If

        '---------------------------------- Go Thru DataTable and Add Data into List ----------------------------------
        For i = 0 To dtOrder.Rows.Count - 1
            If dtOrder.Rows(i).Item("OrderStatusID") <> 5 Then   'this order has been void
                productName = dtOrder.Rows(i).Item("ProductName")
            Else
                productName = "* " & dtOrder.Rows(i).Item("ProductName")
            End If

            ' Picks the unit price used for the line total. RetailPrice and Coupon modes use
            ' Price. Price mode uses RetailPrice, except that negative set types get 0. Example:
            ' in Price mode a -1 child with Price 15 is listed at 0.
            Select Case calDiscountFrom
                Case CalculateDiscountProductBy.RetailPrice, CalculateDiscountProductBy.Coupon
                    foodPrice = dtOrder.Rows(i).Item("Price")

                Case CalculateDiscountProductBy.Price
                    If dtOrder.Rows(i).Item("ProductSetType") < 0 Then
                        foodPrice = dtOrder.Rows(i).Item("Price")
                        foodPrice = 0
                    Else
                        foodPrice = dtOrder.Rows(i).Item("RetailPrice")
                    End If
            End Select

            If IsDBNull(dtOrder.Rows(i).Item("Comment")) = False Then
                comment = dtOrder.Rows(i).Item("Comment")
            Else
                comment = ""
            End If

            ' Statuses 2, 6 and 7 map to process status 0 and all others to 2. When job orders are
            ' stored in the database, a matching job-order row replaces this value below.
            Select Case dtOrder.Rows(i).Item("OrderStatusID")
                Case 2, 6, 7
                    processStatus = 0
                Case Else
                    processStatus = 2
            End Select

            ' A null submit time is written back into the table as Date.MinValue so the CDate
            ' conversion that follows cannot fail on DBNull.
            If IsDBNull(dtOrder.Rows(i).Item("SubmitOrderDateTime")) = True Then
                dtOrder.Rows(i).Item("SubmitOrderDateTime") = Date.MinValue
            End If
            submitDateTime = CDate(dtOrder.Rows(i).Item("SubmitOrderDateTime"))

            If POSJobOrderToDBFeature <> 0 Then
                ' The job-order lookup overrides both the process status and, when its
                ' InsertDateTime is not null, the submit time. Orders without a job-order row keep
                ' the values derived from the order row.
                rSelect = dtJobOrder.Select("OrderDetailID = " & dtOrder.Rows(i).Item("OrderID"))
                If rSelect.Count <> 0 Then
                    processStatus = rSelect(0).Item("JobOrderStatus")
                    If IsDBNull(rSelect(0).Item("InsertDateTime")) = False Then submitDateTime = CDate(rSelect(0).Item("InsertDateTime"))
                End If
            End If

            ' Negative-set children that still carry a price are flagged here. With parent price
            ' display on, the second pass has already zeroed them, so this only triggers when that
            ' setting is off and children keep their own price.
            Select Case dtOrder.Rows(i).Item("ProductSetType")
                Case -1, -6
                    If dtOrder.Rows(i).Item("Price") <> 0 Then dtOrder.Rows(i).Item("IsProductInSetWithPrice") = 1
            End Select

            ' isProductInSetWithPrice is True only for rows flagged 1. A null or any other value gives False.
            If IsDBNull(dtOrder.Rows(i).Item("IsProductInSetWithPrice")) = True Then
                isProductInSetWithPrice = False
            ElseIf dtOrder.Rows(i).Item("IsProductInSetWithPrice") = 1 Then
                isProductInSetWithPrice = True
            Else
                isProductInSetWithPrice = False
            End If

            ' The rounding rule comes from each row, so line totals in one transaction can round
            ' differently.
            productTotalPriceRoundingType = SetRoundingTypeVariable(dtOrder.Rows(i).Item("ProductTotalPriceRoundingType"))

            ' The line total is foodPrice times Amount, rounded with the row's rule, not the
            ' stored TotalPrice column. Example: foodPrice 12.345 and Amount 2 give 24.69 before
            ' the row rounding is applied. The name passed is the raw ProductName column, with no
            ' seat or group prefix.
            Data_OrderDetail.AddOrderDetailDataIntoList(orderList, dtOrder.Rows(i).Item("OrderID"), dtOrder.Rows(i).Item("SplitNo"), dtOrder.Rows(i).Item("ProductID"), dtOrder.Rows(i).Item("ProductCode"), dtOrder.Rows(i).Item("ProductName"), dtOrder.Rows(i).Item("ProductScreenName"), dtOrder.Rows(i).Item("ProductName1"), dtOrder.Rows(i).Item("ProductName2"), dtOrder.Rows(i).Item("ProductName3"), dtOrder.Rows(i).Item("Amount"), RoundingPrice(foodPrice * dtOrder.Rows(i).Item("Amount"), productTotalPriceRoundingType, RoundTo.RoundTo01, POSNoDigitForRoundingDecimal), foodPrice, dtOrder.Rows(i).Item("RetailPrice"), comment, dtOrder.Rows(i).Item("OrderStatusID"), dtOrder.Rows(i).Item("VATType"), dtOrder.Rows(i).Item("AmountType"), dtOrder.Rows(i).Item("ProductSetType"), isProductInSetWithPrice, dtOrder.Rows(i).Item("HasServiceCharge"), dtOrder.Rows(i).Item("NoPrintBill"), dtOrder.Rows(i).Item("DiscountAllow"), dtOrder.Rows(i).Item("PromotionPriceID"), dtOrder.Rows(i).Item("PromotionNPriceID"), dtOrder.Rows(i).Item("IsParent"), dtOrder.Rows(i).Item("IsComment"), dtOrder.Rows(i).Item("IsCommentRequireAmount"), dtOrder.Rows(i).Item("OrderLinkID"), dtOrder.Rows(i).Item("SaleMode"), dtOrder.Rows(i).Item("StaffID"), dtOrder.Rows(i).Item("SeatName"), dtOrder.Rows(i).Item("OrderGroupID"), dtOrder.Rows(i).Item("OrderGroupShortName"), dtOrder.Rows(i).Item("OrderGroupName"), processStatus, submitDateTime, dtOrder.Rows(i).Item("SubRoomID"), productTotalPriceRoundingType, isAddAtBeginList)
        Next

    End Sub

    ''' <summary>
    ''' Each attempt reruns every step from the start, including the deletes and re-initialisation,
    ''' so each step must give the same result when repeated. After the fifth failure (the count
    ''' exceeds 4) the exception is rethrown to the caller. The count starts at the Integer default
    ''' of 0.
    ''' </summary>
    Friend Sub RefreshDiscountPrice(ByVal clsVariable As ClassGlobalVariable, ByVal refreshDiscountDetail As Boolean, ByVal reCaculateDiscount As Boolean, ByRef transDetail As Data_TransactionDetail)
        Dim bComplete As Boolean = False
        Dim intCount As Integer

        Do While bComplete = False
            Try
                If POSSaveToLogFile = True Then WriteDataToLogFile("Start Refresh Discount Function", "")

                If refreshDiscountDetail = True Then
                    If POSSaveToLogFile = True Then WriteDataToLogFile("Retreive All Discount Detail.", "")
                    ' The whole discount detail object is replaced. Later steps read
                    ' CouponPricePromotionList and CalculateDiscountFrom from it, so it must be
                    ' reloaded before they run.
                    transDetail.TransactionDiscountDetail = RetrieveAllDiscountDetailForThisTransaction(clsVariable, transDetail.TransactionID, transDetail.ComputerID, 0)
                End If

                '1. Check Calculate Discount
                If reCaculateDiscount = True Then
                    If POSSaveToLogFile = True Then WriteDataToLogFile("Initial Calculate Price", "")

                    '1.1 Remove Data In CalculatePrice
                    DeleteCalculatePrice(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, "")

                    '1.2 Initial Data In CalculatePrice
                    POSDiscountMySQL.InitialCalculatePrice(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, POSShopID, "")


                    ' The convert-back step runs while the mapping rows between orders and
                    ' converted bonus products still exist; only after it do those rows get
                    ' deleted. Keep this order.
                    If POSConvertNPromoToBonusProduct.IsConvertData = True Then
                        '1.3.1 Convert all NPromo which had been convert to Bonus product back to NPromotion
                        NPromoToBonus_ConvertBonusProductBackToNPromotion(clsVariable, transDetail, False)

                        '1.3.2 Delete all OrderAndNPromoConvertToBonusProduct 
                        POSDiscountMySQL.DeleteDataInOrderNPromoConvertToBonusProduct(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, 0)
                    End If

                    '1.4 Calculate N Promotion And Auto Coupon for Price Discount
                    If POSSaveToLogFile = True Then WriteDataToLogFile("Go To Calculate  N Promotion For Price Discount", "")

                    '1.4.2 Delete all NextReceiptCoupon
                    POSDiscountMySQL.DeleteNextReceiptCouponVoucherDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID)

                    '1.4.3 Calculate N Promotion & Auto Coupon For Price Discount
                    CalculateNPromotionPriceDiscountAndAutoCouponForPriceDiscount(clsVariable, False, (False), transDetail)

                    'Call CalculateTransactionDiscount 
                    If POSSaveToLogFile = True Then WriteDataToLogFile("Go To CalculateTransactionDiscount Function", "")
                    ' With orders present, discounts are applied and the summary is taken without
                    ' the missing-row check, since the price table was just re-initialised. With
                    ' an empty list, the discount step is skipped and only the summary is
                    ' computed.
                    If transDetail.OrderList.Count > 0 Then
                        '5. Calculate Discount
                        CalculateTransactionDiscount(clsVariable, transDetail, CalculateDiscountPriority(0))
                    Else
                        transDetail.TransactionSummary = CalculateAndDisplayTransactionSummaryForTransaction(clsVariable, transDetail, True)
                    End If
                Else
                    ' Without recalculation, the stored discount results are kept and only the
                    ' summary is rebuilt, with missing price rows created first.
                    transDetail.TransactionSummary = CalculateAndDisplayTransactionSummaryForTransaction(clsVariable, transDetail, True)
                End If

                ' Other income is recomputed after the summary on every path, when settings exist,
                ' and reads the summary just stored.
                If POSOtherIncomeSetting.Rows.Count <> 0 Then
                    RefreshOtherIncomeList(clsVariable, transDetail)
                End If

                If POSSaveToLogFile = True Then WriteDataToLogFile("Finish Refresh Discount Function", "")
                bComplete = True

            Catch ex As Exception
                intCount = intCount + 1
                InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, "Error When Refresh Discount : " & ex.ToString)
                If intCount > 4 Then
                    Throw ex
                End If
            End Try
        Loop

    End Sub

    ''' <summary>
    ''' Brings the bonus-product entries in transDetail.OrderList into line with the bonus rows in
    ''' the database. First it removes list entries of status 5, 7 or 8 that no longer have a
    ''' database row. Then it adds rows not yet in the list, with seat, group and job-order data,
    ''' and optionally refreshes the summary.
    ''' </summary>
    Friend Sub RemoveAndInsertAndSubmitNPromotionProduct(ByVal clsVariable As ClassGlobalVariable, ByVal refreshSummary As Boolean, ByRef transDetail As Data_TransactionDetail)
        Dim dtPromoProduct, dtJobOrder, dtSeatName, dtGroupNo As DataTable
        Dim str As String = ""
        Dim rSelect() As DataRow
        Dim bHasUnFinishOrder As Boolean = False
        Dim i As Integer
        Dim processStatus, noPrintBillStatus As Integer
        Dim submitDateTime As Date
        Dim productTotalPriceRoundingType As RoundType
        Dim seatName, groupNoName, groupNoShortName As String
        Dim countFinishOrder As Integer = 0

        'Get all data in table
        dtPromoProduct = POSDiscountMySQL.GetBonusProductInOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, GetCurrentLangIDForProductName(), POSLangIDForProductNameIn2dScreen, dtOrderDetailField, dtProductField)

        '==========Remove Product Which Has Been Remove From Table==========
        For i = 0 To transDetail.OrderList.Count - 1
            ' The For bound is fixed when the loop starts, so after RemoveAt this guard stops the
            ' loop before it reads past the end. Stepping i back revisits the shifted element.
            ' Example: with four entries, removing index 1 sets i to 0, and the next pass reads
            ' the former index 2.
            If i = transDetail.OrderList.Count Then Exit For
            Select Case transDetail.OrderList(i).iOrderStatus
                Case 5, 7, 8

                Case Else
                    Continue For
            End Select

            rSelect = dtPromoProduct.Select("OrderID = " & transDetail.OrderList(i).iOrderID)
            If rSelect.Length = 0 Then
                transDetail.OrderList.RemoveAt(i)
                i = i - 1
            Else
                ' Matched database rows are marked in memory only, so the next loop can drop them
                ' and add just the new ones. Each match also counts toward the early exit.
                rSelect(0).Item("AlreadyProcess") = 1
                countFinishOrder = countFinishOrder + 1
            End If
        Next

        str = ""
        ' When every bonus row is already in the list, the method returns here, and the summary is
        ' not refreshed even if refreshSummary is True.
        If countFinishOrder = dtPromoProduct.Rows.Count Then Exit Sub

        ' Uses the same remove-and-step-back pattern on the DataTable. Unmarked rows stay, and
        ' their OrderIDs are joined; for example 12 and 15 build "12, 15, ".
        For i = 0 To dtPromoProduct.Rows.Count - 1
            If i = dtPromoProduct.Rows.Count Then Exit For
            If dtPromoProduct.Rows(i).Item("AlreadyProcess") = 1 Then
                dtPromoProduct.Rows.RemoveAt(i)
                i = i - 1
            Else
                str = str & dtPromoProduct.Rows(i).Item("OrderID") & ", "
            End If
        Next

        ' Mid drops the trailing comma and space, turning "12, 15, " into "12, 15" for the
        ' job-order filter.
        If str <> "" Then str = Mid(str, 1, Len(str) - 2)

        '==========Insert Data Into Table==========
        '1. Check Have Order Which Status = Submit Then Make it Allow Print
        If POSJobOrderToDBFeature <> 0 Then
            ' The job-order query is restricted to the order IDs just collected, so only the rows
            ' about to be added are fetched.
            dtJobOrder = POSOrderMySQL.GetPrintJobOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, str, True)
        Else
            dtJobOrder = New DataTable
        End If

        If POSAssignSeatWhenOrder Then
            dtSeatName = POSDBSQLFront.POSManageTransaction.GetSeatName(clsVariable.POSDBUtil, clsVariable.POSConn, 0)
        Else
            dtSeatName = New DataTable
        End If

        If POSAssignGroupNoWhenOrder Then
            dtGroupNo = POSDBSQLFront.POSManageTransaction.GetOrderGroupNoMapping(clsVariable.POSDBUtil, clsVariable.POSConn, 0)
        Else
            dtGroupNo = New DataTable
        End If

        '2. Insert Order Into OrderList
        For i = 0 To dtPromoProduct.Rows.Count - 1
            ' Status 7 rows with PrintStatus 2 are set to status 5 both in the database and in the
            ' table, before the process status is derived. They therefore fall into the else
            ' branch below and get process status 2.
            If dtPromoProduct.Rows(i).Item("OrderStatusID") = 7 Then 'Has Confirm Order
                Select Case dtPromoProduct.Rows(i).Item("PrintStatus")
                    Case 0, 1   'Not print or print successful
                        bHasUnFinishOrder = True   'consider this order has not confirm order yet

                    Case 1, 2   'Add or Edit item Which Already Print Order
                        Call POSOrderMySQL.UpdateOrderStatus(clsVariable.POSDBUtil, clsVariable.POSConn, dtPromoProduct.Rows(i).Item("OrderID"), transDetail.TransactionID, transDetail.ComputerID, 5)
                        dtPromoProduct.Rows(i).Item("OrderStatusID") = 5
                End Select
            End If

            ' str is reused here for the comment text, after its order-ID list has served the
            ' job-order query.
            If IsDBNull(dtPromoProduct.Rows(i).Item("Comment")) = False Then
                str = dtPromoProduct.Rows(i).Item("Comment")
            Else
                str = ""
            End If

            Select Case dtPromoProduct.Rows(i).Item("OrderStatusID")
                Case 2, 6, 7
                    processStatus = 0
                Case Else
                    processStatus = 2
            End Select

            If IsDBNull(dtPromoProduct.Rows(i).Item("SubmitOrderDateTime")) = True Then
                submitDateTime = Date.MinValue
            Else
                submitDateTime = CDate(dtPromoProduct.Rows(i).Item("SubmitOrderDateTime"))
            End If

            If POSJobOrderToDBFeature <> 0 Then
                rSelect = dtJobOrder.Select("OrderDetailID = " & dtPromoProduct.Rows(i).Item("OrderID"))
                If rSelect.Count <> 0 Then
                    processStatus = rSelect(0).Item("JobOrderStatus")
                    If IsDBNull(rSelect(0).Item("InsertDateTime")) = False Then submitDateTime = CDate(rSelect(0).Item("InsertDateTime"))
                End If
            End If

            'Insert Order Into OrderList
            productTotalPriceRoundingType = SetRoundingTypeVariable(dtPromoProduct.Rows(i).Item("ProductTotalPriceRoundingType"))

            ' Same seat and group lookup as SetSeatAndOrderGroupNoForOrderDataTable, but into
            ' local variables. Unlike that method, the group lookup does not check the field list,
            ' only whether the mapping table has rows.
            If dtPromoProduct.Rows(i).Item("StaffID") <> 0 And dtSeatName.Rows.Count > 0 Then
                rSelect = dtSeatName.Select("SeatID = " & dtPromoProduct.Rows(i).Item("StaffID"))
                seatName = ""
                If rSelect.Length > 0 Then
                    If IsDBNull(rSelect(0).Item("SeatName")) = False Then
                        seatName = rSelect(0).Item("SeatName")
                    End If
                End If
            Else
                seatName = ""
            End If

            groupNoName = ""
            groupNoShortName = ""
            If dtPromoProduct.Rows(i).Item("OrderGroupID") <> 0 And dtGroupNo.Rows.Count > 0 Then
                rSelect = dtGroupNo.Select("GroupNo = " & dtPromoProduct.Rows(i).Item("OrderGroupID"))
                If rSelect.Length > 0 Then
                    If Not IsDBNull(rSelect(0).Item("GroupNoName")) Then groupNoName = rSelect(0).Item("GroupNoName")
                    If Not IsDBNull(rSelect(0).Item("GroupNoShortName")) Then groupNoShortName = rSelect(0).Item("GroupNoShortName")
                End If
            End If

            ' Bonus entries take the stored total price, rounded, instead of price times amount.
            ' They are added with isProductInSetWithPrice False and no parent, comment or link data.
            Data_OrderDetail.AddOrderDetailDataIntoList(transDetail.OrderList, dtPromoProduct.Rows(i).Item("OrderID"), dtPromoProduct.Rows(i).Item("SplitNo"), dtPromoProduct.Rows(i).Item("ProductID"), dtPromoProduct.Rows(i).Item("ProductCode"), dtPromoProduct.Rows(i).Item("ProductName"), dtPromoProduct.Rows(i).Item("ProductScreenName"), dtPromoProduct.Rows(i).Item("ProductName1"), dtPromoProduct.Rows(i).Item("ProductName2"), dtPromoProduct.Rows(i).Item("ProductName3"), dtPromoProduct.Rows(i).Item("Amount"), RoundingPrice(dtPromoProduct.Rows(i).Item("TotalPrice"), productTotalPriceRoundingType, RoundTo.RoundTo01, POSNoDigitForRoundingDecimal), dtPromoProduct.Rows(i).Item("Price"), dtPromoProduct.Rows(i).Item("RetailPrice"), str, dtPromoProduct.Rows(i).Item("OrderStatusID"), dtPromoProduct.Rows(i).Item("VATType"), dtPromoProduct.Rows(i).Item("AmountType"), dtPromoProduct.Rows(i).Item("ProductSetType"), False, dtPromoProduct.Rows(i).Item("HasServiceCharge"), dtPromoProduct.Rows(i).Item("NoPrintBill"), dtPromoProduct.Rows(i).Item("DiscountAllow"), dtPromoProduct.Rows(i).Item("PromotionPriceID"), dtPromoProduct.Rows(i).Item("PromotionNPriceID"), 0, 0, 0, 0, dtPromoProduct.Rows(i).Item("SaleMode"), dtPromoProduct.Rows(i).Item("StaffID"), seatName, dtPromoProduct.Rows(i).Item("OrderGroupID"), groupNoShortName, groupNoName, processStatus, submitDateTime, dtPromoProduct.Rows(i).Item("SubRoomID"), productTotalPriceRoundingType, POSDisplayOrderAtEndOfList = False)
        Next

        '3. Get Summary
        If refreshSummary = True Then
            ' The summary is rebuilt only on request. Both calls in this module pass False and
            ' leave the summary to their callers.
            transDetail.TransactionSummary = CalculateAndDisplayTransactionSummaryForTransaction(clsVariable, transDetail, True)
        End If

    End Sub

    ''' <summary>
    ''' Applies discounts for the given priority, then rebuilds the summary with the missing-row
    ''' check off, since it relies on price rows that already exist. resultText from the discount
    ''' call is not used further.
    ''' </summary>
    Friend Sub CalculateTransactionDiscount(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, ByVal calDiscountType As DiscountType)
        Dim resultText As String = ""

        If POSSaveToLogFile Then WriteDataToLogFile("Start Calculate Discount Function", "")

        Call CalculateDiscountForNormalTransaction(clsVariable, transDetail, calDiscountType, False, resultText)

        If POSSaveToLogFile Then WriteDataToLogFile("Calculate And Display Transaction Summary After Calculate Discount", "")

        transDetail.TransactionSummary = CalculateAndDisplayTransactionSummaryForTransaction(clsVariable, transDetail, False)

        If POSSaveToLogFile Then WriteDataToLogFile("Finish Calculate Transaction Discount Function", "")
    End Sub

    ''' <summary>
    ''' Finds orders with no row in the price-calculation table and re-creates rows only for those
    ''' IDs. An empty ID string means nothing is missing and nothing is touched, so discounts
    ''' already calculated for other orders are kept.
    ''' </summary>
    Friend Sub CheckAndCreateMissingOrderIDInOrderDetailPriceCalculateTemp(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail)
        Dim orderID As String = POSTransactionSummaryMySQL.GetOrderIDNotInOrderDetailPriceTemp(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID)

        If orderID <> "" Then
            If POSSaveToLogFile Then WriteDataToLogFile("Initial Data For Order Not In CalculateTemp", "")
            DeleteCalculatePrice(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, orderID)

            POSDiscountMySQL.InitialCalculatePrice(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, POSShopID, orderID)
        End If

    End Sub

    ''' <summary>
    ''' Builds the summary from the per-order price rows and keeps the transaction's has-order flag
    ''' in line with it. Pass True for the check flag when orders may have been added since the
    ''' price table was last initialised.
    ''' </summary>
    Friend Function CalculateAndDisplayTransactionSummaryForTransaction(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, ByVal isCheckMissingeOrderIDInPriceTemp As Boolean) As Data_TransactionSummary
        If isCheckMissingeOrderIDInPriceTemp = True Then
            CheckAndCreateMissingOrderIDInOrderDetailPriceCalculateTemp(clsVariable, transDetail)
        End If

        '1. Get Price Detail
        If POSSaveToLogFile Then WriteDataToLogFile("Get Price Detail for Calculate Summary", "")

        ' Each row holds one order's prices and discounts as calculated in the database.
        ' GenerateTransactionSummary sums them, and the other-amount discount is read separately
        ' because it is not tied to a single order.
        Dim dt As DataTable = POSDiscountMySQL.GetPriceDetailInEachOrder(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID)
        Dim otSummary As Data_TransactionSummary
        Dim otherDiscount As Decimal = POSDiscountMySQL.GetOtherAmountDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID)

        '2. Calculate Transaction Summary Price
        If POSSaveToLogFile Then WriteDataToLogFile("Generate Transaction Summary", "")

        ' The call passes isForWebService False, so it also builds promotion-name lines and saves
        ' exclude VAT and service charge to the transaction.
        otSummary = GenerateTransactionSummary(clsVariable, transDetail.TransactionID, transDetail.ComputerID, dt, otherDiscount, transDetail.TransactionDiscountDetail.CalculateDiscountFrom, transDetail.OtherIncomeList, transDetail.TransactionDiscountDetail.IsCalculateServiceCharge, transDetail.TransactionDiscountDetail.IsSkipCalculateExcludeVAT, False)

        'Update haveOrder value in Transaction
        If (otSummary.fTotalProductAmount > 0 And transDetail.HasOrder = False) Or (otSummary.fTotalProductAmount = 0 And transDetail.HasOrder = True And transDetail.IsSplitTransaction = False) Or (transDetail.HasOrder = False And transDetail.IsSplitTransaction = True) Then
            If otSummary.fTotalProductAmount > 0 And transDetail.HasOrder = False Then
                transDetail.HasOrder = True
            ElseIf otSummary.fTotalProductAmount = 0 And transDetail.HasOrder = True Then
                transDetail.HasOrder = False
            ElseIf transDetail.HasOrder = False And transDetail.IsSplitTransaction = True Then
                transDetail.HasOrder = True
            End If

            ' For this main-system setting, a list that has orders and no-print-bill detail keeps
            ' the flag on even when the counted amount is zero.
            Select Case POSMainSystemCompany
                Case MainSystemForCompany.PRIBEBEX
                    'Just customer buy Preswine, Rental This case doesn't call CalculateDiscount
                    If transDetail.OrderList.Count > 0 And transDetail.NoPrintBillDetail > 0 Then
                        transDetail.HasOrder = True
                    End If
            End Select

            Call POSOrderMySQL.UpdateTransactionHasOrder(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, transDetail.HasOrder)
        End If

        'Check have no print bill order
        Select Case POSMainSystemCompany
            ' This second check also runs when none of the three cases above applied, so the flag
            ' is set and saved whenever such a transaction still shows it off.
            Case MainSystemForCompany.PRIBEBEX
                If transDetail.OrderList.Count > 0 And transDetail.NoPrintBillDetail > 0 And transDetail.HasOrder = False Then
                    transDetail.HasOrder = True
                    Call POSOrderMySQL.UpdateTransactionHasOrder(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, transDetail.HasOrder)
                End If
        End Select
        If POSSaveToLogFile Then WriteDataToLogFile("Finish Generate Transaction Summary", "")

        Return otSummary
    End Function

    ''' <summary>
    ''' One pass over the price rows accumulates the subtotal, unsubmitted price, product count,
    ''' discounts, VAT bases and service-charge base. Then it derives service charge, VAT and the
    ''' totals, applies rounding and builds the promotion names and display list. It also saves
    ''' exclude VAT and service charge unless it was called for the web service.
    ''' </summary>
    Private Function GenerateTransactionSummary(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer, ByVal transComID As Integer, ByVal dtOrderPriceDetail As DataTable, ByVal otherDiscountAmount As Decimal, ByVal transCalDiscountFrom As CalculateDiscountProductBy, ByVal otherIncomeList As List(Of Data_OtherIncome), ByVal isCalServiceCharge As Boolean, ByVal isSkipCalExcludeVAT As Boolean, ByVal isForWebService As Boolean) As Data_TransactionSummary
        Dim transSummary As New Data_TransactionSummary
        Dim dtNPromoPriceDetail As DataTable

        If POSConvertNPromoToBonusProduct.IsConvertData = True Then
            ' These converted bonus rows are used only to subtract promotion value from the
            ' service-charge base further down.
            dtNPromoPriceDetail = POSDiscountMySQL.GetOrderNPromoConvertToBonusProductForCalculateSummary(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID)
        Else
            dtNPromoPriceDetail = New DataTable
        End If

        Dim productPrice As New Data_ProductPriceVAT
        Dim orderPrice As New Data_ProductPriceVAT
        Dim serviceChargePrice As New Data_ServiceChargePrice
        Dim priceTotal, fValue, priceRetail, fTotalSalePrice As Decimal
        Dim dtPromoName As DataTable
        Dim i, j As Integer
        Dim hasUnFinishOrder As Boolean = False
        Dim unSubmitPrice, foodTotalPrice, foodRetailPrice, serviceCharge As Decimal
        Dim promoDiscount, voucherDiscount As Decimal
        Dim fMemberDiscount, fStaffDiscount, fCouponDiscount As Decimal
        Dim totalProductAmount As Decimal
        Dim totalPrice As Decimal = 0
        Dim orderIDList As String = ""

        For i = 0 To dtOrderPriceDetail.Rows.Count - 1
            '1. Get OrderID For Get Promotion Name
            orderIDList = orderIDList & dtOrderPriceDetail.Rows(i).Item("OrderID") & ", "

            '2. Add Price
            Select Case dtOrderPriceDetail.Rows(i).Item("OrderStatusID")
                ' Statuses 2, 8, 7 and 6 add to both the subtotal and the unsubmitted price; 1 and
                ' 5 add to the subtotal only; 3 and 4 add nothing. In Price mode, negative set
                ' types use FoodTotalPrice and others FoodRetailPrice, and the unfinished flag is
                ' not set.
                Case 2, 8, 7, 6   'Has Confirm Order Or Has Been Open Table Order
                    If transCalDiscountFrom <> CalculateDiscountProductBy.Price Then
                        foodTotalPrice = foodTotalPrice + dtOrderPriceDetail.Rows(i).Item("FoodTotalPrice")
                        unSubmitPrice = unSubmitPrice + dtOrderPriceDetail.Rows(i).Item("FoodTotalPrice")
                        hasUnFinishOrder = True 'consider this order has not confirm order yet
                    Else
                        Select Case dtOrderPriceDetail.Rows(i).Item("ProductSetType")
                            Case Is < 0
                                foodTotalPrice = foodTotalPrice + dtOrderPriceDetail.Rows(i).Item("FoodTotalPrice")
                                unSubmitPrice = unSubmitPrice + dtOrderPriceDetail.Rows(i).Item("FoodTotalPrice")
                            Case Else
                                foodTotalPrice = foodTotalPrice + dtOrderPriceDetail.Rows(i).Item("FoodRetailPrice")
                                unSubmitPrice = unSubmitPrice + dtOrderPriceDetail.Rows(i).Item("FoodRetailPrice")
                        End Select
                    End If

                    Select Case dtOrderPriceDetail.Rows(i).Item("ProductSetType")
                        ' Set types 14, -6, -1 and -3 and rows with ReturnOrderType 2 do not count
                        ' toward the product amount. Example: a parent with FoodAmount 1 and two
                        ' -1 children gives a count of 1.
                        Case 14, -6, -1, -3
                        Case Else
                            Select Case dtOrderPriceDetail.Rows(i).Item("ReturnOrderType")
                                Case 2

                                Case Else
                                    totalProductAmount = totalProductAmount + dtOrderPriceDetail.Rows(i).Item("FoodAmount")
                            End Select
                    End Select

                Case 1, 5
                    If transCalDiscountFrom <> CalculateDiscountProductBy.Price Then
                        foodTotalPrice = foodTotalPrice + dtOrderPriceDetail.Rows(i).Item("FoodTotalPrice")
                    Else
                        Select Case dtOrderPriceDetail.Rows(i).Item("ProductSetType")
                            Case Is < 0
                                foodTotalPrice = foodTotalPrice + dtOrderPriceDetail.Rows(i).Item("FoodTotalPrice")
                            Case Else
                                foodTotalPrice = foodTotalPrice + dtOrderPriceDetail.Rows(i).Item("FoodRetailPrice")
                        End Select
                    End If

                    Select Case dtOrderPriceDetail.Rows(i).Item("ProductSetType")
                        Case 14, -6, -1, -3
                        Case Else
                            Select Case dtOrderPriceDetail.Rows(i).Item("ReturnOrderType")
                                Case 2

                                Case Else
                                    totalProductAmount = totalProductAmount + dtOrderPriceDetail.Rows(i).Item("FoodAmount")
                            End Select
                    End Select

                Case 3, 4
            End Select

            'Add Discount
            Select Case dtOrderPriceDetail.Rows(i).Item("OrderStatusID")
                ' Discounts are summed over the same six statuses. Outside Price mode, each
                ' non-negative set row adds its retail minus total price as price-promotion
                ' discount. Example: retail 100 and total 85 add 15.
                Case 2, 8, 7, 6, 1, 5   'Of order which has been confirm order or open table
                    If transCalDiscountFrom <> CalculateDiscountProductBy.Price AndAlso dtOrderPriceDetail.Rows(i).Item("ProductSetType") >= 0 Then
                        totalPrice = totalPrice + (dtOrderPriceDetail.Rows(i).Item("FoodRetailPrice") - dtOrderPriceDetail.Rows(i).Item("FoodTotalPrice"))
                    End If

                    ' The N-promotion discount column is ignored in Price mode. Every other
                    ' discount column is summed in all modes, with nulls skipped.
                    If Not IsDBNull(dtOrderPriceDetail.Rows(i).Item("PricePromotionDiscount")) And transCalDiscountFrom <> CalculateDiscountProductBy.Price Then
                        promoDiscount = promoDiscount + dtOrderPriceDetail.Rows(i).Item("PricePromotionDiscount")
                    End If

                    If Not IsDBNull(dtOrderPriceDetail.Rows(i).Item("VoucherDiscount")) Then
                        voucherDiscount = voucherDiscount + dtOrderPriceDetail.Rows(i).Item("VoucherDiscount")
                    End If

                    If Not IsDBNull(dtOrderPriceDetail.Rows(i).Item("MemberDiscount")) Then
                        fMemberDiscount = fMemberDiscount + dtOrderPriceDetail.Rows(i).Item("MemberDiscount")
                    End If

                    If Not IsDBNull(dtOrderPriceDetail.Rows(i).Item("StaffDiscount")) Then
                        fStaffDiscount = fStaffDiscount + dtOrderPriceDetail.Rows(i).Item("StaffDiscount")
                    End If

                    If Not IsDBNull(dtOrderPriceDetail.Rows(i).Item("CouponDiscount")) Then
                        fCouponDiscount = fCouponDiscount + dtOrderPriceDetail.Rows(i).Item("CouponDiscount")
                    End If

                    ' priceTotal collects the other-percent discount and fValue the per-product
                    ' other discount; both feed the other-discount summary below.
                    If Not IsDBNull(dtOrderPriceDetail.Rows(i).Item("OtherPercentDiscount")) Then
                        priceTotal = priceTotal + dtOrderPriceDetail.Rows(i).Item("OtherPercentDiscount")
                    End If

                    If Not IsDBNull(dtOrderPriceDetail.Rows(i).Item("EachProductOtherDiscount")) Then
                        fValue = fValue + dtOrderPriceDetail.Rows(i).Item("EachProductOtherDiscount")
                    End If
            End Select

            'Calculate Total Retail Price
            If dtOrderPriceDetail.Rows(i).Item("ProductSetType") < 0 Then
                priceRetail = priceRetail + dtOrderPriceDetail.Rows(i).Item("FoodTotalPrice")
            Else
                priceRetail = priceRetail + dtOrderPriceDetail.Rows(i).Item("FoodRetailPrice")
            End If

            'Get Price Include, Exclude VAT
            If dtOrderPriceDetail.Rows(i).Item("OrderStatusID") <> 3 And dtOrderPriceDetail.Rows(i).Item("OrderStatusID") <> 4 Then
                Select Case dtOrderPriceDetail.Rows(i).Item("VATType")
                    Case 0
                        productPrice.fPriceNoVAT = productPrice.fPriceNoVAT + dtOrderPriceDetail.Rows(i).Item("CalculatePrice")

                    Case 1
                        productPrice.fPriceIncludeVAT = productPrice.fPriceIncludeVAT + dtOrderPriceDetail.Rows(i).Item("CalculatePrice")
                        If GetProgramPropertyValue(POSProgramPropertyList, 28, 0) = 1 Then
                            foodRetailPrice = foodRetailPrice + dtOrderPriceDetail.Rows(i).Item("FoodTotalPrice")
                        End If

                    Case 2
                        productPrice.fPriceExcludeVAT = productPrice.fPriceExcludeVAT + dtOrderPriceDetail.Rows(i).Item("CalculatePrice")
                        If GetProgramPropertyValue(POSProgramPropertyList, 28, 0) = 1 Then
                            fTotalSalePrice = fTotalSalePrice + dtOrderPriceDetail.Rows(i).Item("FoodTotalPrice")
                        End If
                End Select

            End If

            'If shop has service charge and product has serviceCharge, then
            If POSServiceCharge > 0 Then
                ' Only rows flagged for service charge add to the base. Converted N-promotion
                ' value is subtracted: Price times PromoAmount when cutting from total price, less
                ' DiscountPrice when cutting from sale price. Example: Price 50, PromoAmount 2 and
                ' DiscountPrice 30 subtract 100 or 70. The base uses FoodTotalPrice or
                ' CalculatePrice to match.
                If dtOrderPriceDetail.Rows(i).Item("HasServiceCharge") = 1 Then
                    Dim discount As Decimal = 0
                    Dim rSelect() As DataRow

                    If dtNPromoPriceDetail.Rows.Count > 0 Then
                        'Calculate Discount		
                        rSelect = dtNPromoPriceDetail.Select("OrderDetailID = " & dtOrderPriceDetail.Rows(i).Item("OrderID") & " AND PromoAmount <> 0 ")
                        For j = 0 To rSelect.Length - 1
                            Select Case POSServiceChargeType
                                Case ServiceChargeType.ServiceChargeCutFromTotalPrice
                                    discount = discount + (rSelect(j).Item("Price") * rSelect(j).Item("PromoAmount"))

                                Case ServiceChargeType.ServiceChargeCutFromSalePrice
                                    discount = discount + ((rSelect(j).Item("Price") * rSelect(j).Item("PromoAmount")) - rSelect(j).Item("DiscountPrice"))
                            End Select
                        Next
                    End If

                    Select Case POSServiceChargeType
                        Case ServiceChargeType.ServiceChargeCutFromTotalPrice
                            Select Case dtOrderPriceDetail.Rows(i).Item("VATType")
                                Case 0
                                    orderPrice.fPriceNoVAT = orderPrice.fPriceNoVAT + (dtOrderPriceDetail.Rows(i).Item("FoodTotalPrice") - discount)

                                Case 2
                                    orderPrice.fPriceExcludeVAT = orderPrice.fPriceExcludeVAT + (dtOrderPriceDetail.Rows(i).Item("FoodTotalPrice") - discount)

                                Case 1
                                    orderPrice.fPriceIncludeVAT = orderPrice.fPriceIncludeVAT + (dtOrderPriceDetail.Rows(i).Item("FoodTotalPrice") - discount)
                            End Select
                        Case ServiceChargeType.ServiceChargeCutFromSalePrice
                            Select Case dtOrderPriceDetail.Rows(i).Item("VATType")
                                Case 0
                                    orderPrice.fPriceNoVAT = orderPrice.fPriceNoVAT + (dtOrderPriceDetail.Rows(i).Item("CalculatePrice") - discount)

                                Case 2
                                    orderPrice.fPriceExcludeVAT = orderPrice.fPriceExcludeVAT + (dtOrderPriceDetail.Rows(i).Item("CalculatePrice") - discount)

                                Case 1
                                    orderPrice.fPriceIncludeVAT = orderPrice.fPriceIncludeVAT + (dtOrderPriceDetail.Rows(i).Item("CalculatePrice") - discount)
                            End Select
                    End Select

                End If
            End If
        Next

        '3. Calculate Service Charge If Have
        If POSServiceCharge > 0 And isCalServiceCharge = True Then
            ' Service charge is calculated only when the shop rate is positive and the transaction
            ' allows it; otherwise all three parts are zero.
            serviceChargePrice = CalculateServiceCharge(orderPrice, POSServiceCharge)
        Else
            serviceChargePrice.fServiceChargeExcludeVAT = 0
            serviceChargePrice.fServiceChargeWithoutVAT = 0
            serviceChargePrice.fServiceChargePrice = 0
        End If

        '4. Calculate Total Price
        '4.1 Calculate VAT Price and get Exclude VAT Price
        If GetProgramPropertyValue(POSProgramPropertyList, 28, 0) = 0 Then
            foodRetailPrice = productPrice.fPriceIncludeVAT
            fTotalSalePrice = productPrice.fPriceExcludeVAT
        End If

        ' The VAT already inside include-VAT prices is base times rate over 100 plus rate.
        ' Example: 107 at 7% gives 7.00, formatted to the configured VAT decimals.
        transSummary.TransactionProductVAT.fPriceIncludeVAT = Format(((foodRetailPrice * POSShopVAT) / (100 + POSShopVAT)), GetDecimalPositionString(POSNoDecimalDigitForCalculateVAT))

        ' VAT on exclude-VAT prices is added on top: 200 at 7% gives 14. When the transaction
        ' skips it, this VAT and the service charge's VAT are zeroed, and the service charge falls
        ' to its without-VAT part.
        If isSkipCalExcludeVAT = False Then
            transSummary.TransactionProductVAT.fPriceExcludeVAT = (fTotalSalePrice * POSShopVAT) / 100
        Else
            transSummary.TransactionProductVAT.fPriceExcludeVAT = 0
            serviceChargePrice.fServiceChargeExcludeVAT = 0
            serviceChargePrice.fServiceChargePrice = serviceChargePrice.fServiceChargeWithoutVAT
        End If

        ' The exclude VAT is rounded with the VAT rounding rule, then formatted to the VAT
        ' decimals. Everything below uses this rounded value.
        transSummary.TransactionProductVAT.fPriceExcludeVAT = Format(RoundingPrice(transSummary.TransactionProductVAT.fPriceExcludeVAT, POSVATRoundType, RoundTo.RoundTo01, POSNoDigitForRoundingDecimal), GetDecimalPositionString(POSNoDecimalDigitForCalculateVAT))
        '4.2 Add All Price
        fTotalSalePrice = productPrice.fPriceNoVAT + productPrice.fPriceIncludeVAT + productPrice.fPriceExcludeVAT + transSummary.TransactionProductVAT.fPriceExcludeVAT
        '4.3 If Free Bill, then make all header = 0

        If fTotalSalePrice = 0 And POSServiceCharge > 0 And POSShopProperty.Item("CalculateServiceChargeWhenFreeBill") = 0 Then
            serviceChargePrice.fServiceChargeExcludeVAT = 0
            serviceChargePrice.fServiceChargeWithoutVAT = 0
            serviceChargePrice.fServiceChargePrice = 0
        End If

        'Get SCD Exempt Sale Price
        Call GetSCDExemptSalePriceAndVAT(clsVariable, transID, transComID, transSummary)

        transSummary.fSubTotalPrice = foodTotalPrice
        transSummary.fUnSubmitPrice = unSubmitPrice
        transSummary.fTotalRetailPrice = priceRetail
        transSummary.bHasUnFinishOrder = hasUnFinishOrder
        transSummary.ServiceCharge = serviceChargePrice
        transSummary.OrderTransactionPrice = productPrice

        ' The sale total is the three price buckets plus service charge and exclude VAT, less
        ' exempt VAT. GetSCDExemptSalePriceAndVAT fills the exempt fields just above, so that call
        ' must stay before this sum.
        transSummary.fTotalSalePrice = (productPrice.fPriceNoVAT + productPrice.fPriceIncludeVAT + productPrice.fPriceExcludeVAT + serviceChargePrice.fServiceChargePrice + transSummary.TransactionProductVAT.fPriceExcludeVAT) - transSummary.fExemptVAT
        '4.4 Result
        ReAdjustTransactionExcludeVAT(clsVariable, transSummary, otherIncomeList)
        ' Rounding happens after ReAdjustTransactionExcludeVAT, which may shift the sale total by
        ' a rounding difference. Example: a total lowered from 214.01 to 214.00 is rounded from
        ' 214.00.
        fTotalSalePrice = RoundingPrice(transSummary.fTotalSalePrice, POSTotalTransactionRoundType, RoundTo.RoundTo01, POSNoDigitForRoundingDecimal)

        transSummary.fDiscount_OtherPercent = priceTotal
        transSummary.fDiscount_OtherAmount = otherDiscountAmount

        If otherDiscountAmount <> 0 Then
            fValue = 0 'Only Cal OtherAmount And OtherPercent Discount
        End If
        transSummary.fDiscount_OtherEachProduct = fValue
        ' The other-discount summary adds the percent, per-product and amount parts; with an
        ' other-amount discount present, the per-product part is already zero here.
        transSummary.fDiscount_OtherSummary = transSummary.fDiscount_OtherPercent + transSummary.fDiscount_OtherEachProduct + transSummary.fDiscount_OtherAmount

        transSummary.fDiscount_PriceNPromotion = promoDiscount
        transSummary.fDiscount_PricePromotion = totalPrice
        transSummary.fDiscount_Member = fMemberDiscount
        transSummary.fDiscount_Staff = fStaffDiscount
        transSummary.fDiscount_Coupon = fCouponDiscount
        transSummary.fDiscount_Voucher = voucherDiscount
        ' The overall discount is the other-discount summary plus member, staff, coupon, voucher,
        ' N-promotion and price-promotion discounts.
        transSummary.fDiscount_Summary = transSummary.fDiscount_OtherSummary + transSummary.fDiscount_Member + transSummary.fDiscount_Staff + transSummary.fDiscount_Coupon + transSummary.fDiscount_Voucher + transSummary.fDiscount_PriceNPromotion + transSummary.fDiscount_PricePromotion
        ' Promotion names are fetched only when there are orders and the call is not for the web
        ' service. Mid removes the trailing comma and space from the ID list first.
        If orderIDList <> "" And isForWebService = False Then
            '5. Summary Discount History
            'Summary Price Promotion
            '   Remove All OrderDetailID Which Not Calculate Price In DisplaySummary
            orderIDList = Mid(orderIDList, 1, Len(orderIDList) - 2)

            dtPromoName = POSDiscountMySQL.GetPromotionNameInOrderPromotionDetailForDisplaySummary(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, orderIDList, True)
            For i = 0 To dtPromoName.Rows.Count - 1
                Select Case dtPromoName.Rows(i).Item("TypeID")
                    Case 6   'Not show Buy for get or Buy Get promotion
                        Continue For
                End Select

                If IsDBNull(dtPromoName.Rows(i).Item("PromotionPriceName")) = True Then dtPromoName.Rows(i).Item("PromotionPriceName") = ""
                Dim promotionName As String = dtPromoName.Rows(i).Item("PromotionPriceName")
                ' A null name becomes empty. A name applied more than once gets its count, so
                ' "Lunch" used 3 times shows as "Lunch (3)".
                If dtPromoName.Rows(i).Item("NumberDiscount") > 1 Then
                    promotionName = promotionName & " (" & dtPromoName.Rows(i).Item("NumberDiscount") & ")"
                End If
                transSummary.SummaryByPromotionNameList.Add(Data_DiscountSummaryByPromotionName.NewSummaryByPromotionName(dtPromoName.Rows(i).Item("TypeID"), promotionName, dtPromoName.Rows(i).Item("DiscountPrice")))
            Next
        End If

        'Summary By Other Amount Discount (Other All Amount)
        If transSummary.fDiscount_OtherSummary > 0 Then
            ' A positive other-discount total is added as one more line with TypeID 6 and language
            ' text 5/1. This happens even when the promotion query above was skipped.
            transSummary.SummaryByPromotionNameList.Add(Data_DiscountSummaryByPromotionName.NewSummaryByPromotionName(6, POSLanguageFunction.GetLanguageText(5, 1, "ส่วนลดอื่น ๆ"), transSummary.fDiscount_OtherSummary))
        End If

        transSummary.fGrandTotalPrice = fTotalSalePrice
        transSummary.fTotalProductAmount = totalProductAmount

        transSummary.TransactionID = transID
        transSummary.ComputerID = transComID

        ' The transaction VAT and vatable fields are reset to zero in every summary this function
        ' returns.
        transSummary.fTransactionVAT = 0
        transSummary.fTransactionVATAble = 0

        Dim displayPromoName As Boolean = True
        ' With other income, CalculateOtherIncomeSummary adds it to the totals, readjusts VAT,
        ' rounds the grand total again and builds the display list. Without it, the list is built
        ' straight from the values set above.
        If otherIncomeList.Count > 0 Then
            CalculateOtherIncomeSummary(clsVariable, transID, transComID, otherIncomeList, displayPromoName, isForWebService, transSummary)

        Else
            transSummary.DisplaySummaryList = SetDisplaySummaryList(clsVariable, displayPromoName, transSummary, otherIncomeList, isForWebService)

        End If

        ' Web-service calls only compute values; the other calls store exclude VAT, both
        ' service-charge parts, other income and exempt VAT on the transaction.
        If isForWebService = False Then
            '8. Save ExcludeVAT and ServiceCharge
            Call POSTransactionSummaryMySQL.SaveTransactionExcludeVATAndServiceCharge(clsVariable.POSDBUtil, clsVariable.POSConn, dtOrderTransactionField, transID, transComID, transSummary.TransactionProductVAT.fPriceExcludeVAT, transSummary.ServiceCharge.fServiceChargeWithoutVAT, transSummary.ServiceCharge.fServiceChargeExcludeVAT, transSummary.fOtherIncomeSummary, transSummary.fOtherIncomeSummaryVAT, transSummary.fExemptVAT)
        End If

        Return transSummary

    End Function

    ''' <summary>
    ''' Reconciles VAT worked out from the vatable total with the sum of separately rounded VAT
    ''' parts. Any difference is taken off the first non-zero part: product exclude VAT, then
    ''' service-charge VAT, then other-income VAT. Nothing is done when there is no exclude VAT or
    ''' when program property 28 is 1.
    ''' </summary>
    Private Sub ReAdjustTransactionExcludeVAT(ByVal clsVariable As ClassGlobalVariable, ByRef transSummary As Data_TransactionSummary, ByVal otherIncomeList As List(Of Data_OtherIncome))
        '1. Check Have Exclude VAT Price
        If transSummary.TransactionProductVAT.fPriceExcludeVAT = 0 Then Exit Sub
        If GetProgramPropertyValue(POSProgramPropertyList, 28, 0) = 1 Then Exit Sub

        '2. Check Have Rounding 
        Dim totalVatableValue As Decimal = transSummary.fTotalSalePrice - transSummary.OrderTransactionPrice.fPriceNoVAT
        If POSShopProperty.Item("IsServiceChargeIncludeVAT") = 1 Then
            totalVatableValue = totalVatableValue - transSummary.ServiceCharge.fServiceChargePrice
        End If
        'Deduct OtherIncome Price
        If otherIncomeList.Count > 0 And transSummary.fOtherIncomeSummary <> 0 Then
            For Each otIncome As Data_OtherIncome In otherIncomeList
                If otIncome.IncomeVAT = 0 Then
                    totalVatableValue = totalVatableValue - otIncome.IncomePrice
                End If
            Next
        End If
        totalVatableValue = totalVatableValue - (transSummary.fExemptVAT_SalePrice - transSummary.fExemptVAT)

        ' VAT is taken out of the vatable total and formatted to the VAT decimals. Example: 107 at
        ' 7% gives 7.00.
        Dim valueForCal As Decimal = (totalVatableValue * POSShopVAT) / (100 + POSShopVAT)
        valueForCal = Format(valueForCal, GetDecimalPositionString(POSNoDecimalDigitForCalculateVAT))

        ' The difference is the sum of the VAT parts minus the value just computed. Example: parts
        ' of 7.01 against 7.00 leave 0.01, so the sale total and the product exclude VAT both drop
        ' by 0.01.
        totalVatableValue = (transSummary.TransactionProductVAT.fPriceExcludeVAT + transSummary.TransactionProductVAT.fPriceIncludeVAT + transSummary.ServiceCharge.fServiceChargeExcludeVAT + transSummary.fOtherIncomeSummaryVAT) - transSummary.fExemptVAT
        totalVatableValue = totalVatableValue - valueForCal

        If totalVatableValue <> 0 Then
            transSummary.fTotalSalePrice = transSummary.fTotalSalePrice - totalVatableValue

            If transSummary.TransactionProductVAT.fPriceExcludeVAT <> 0 Then
                transSummary.TransactionProductVAT.fPriceExcludeVAT = transSummary.TransactionProductVAT.fPriceExcludeVAT - totalVatableValue
                totalVatableValue = 0
            End If

            ' The difference moves from the service charge's VAT part into its without-VAT part,
            ' so the service-charge price itself is unchanged. Example: VAT 1.41 becomes 1.40 and
            ' 20.00 becomes 20.01.
            If totalVatableValue <> 0 And transSummary.ServiceCharge.fServiceChargeExcludeVAT <> 0 Then
                transSummary.ServiceCharge.fServiceChargeExcludeVAT = transSummary.ServiceCharge.fServiceChargeExcludeVAT - totalVatableValue
                transSummary.ServiceCharge.fServiceChargeWithoutVAT = transSummary.ServiceCharge.fServiceChargeWithoutVAT + totalVatableValue
                totalVatableValue = 0
            End If

            If totalVatableValue <> 0 And transSummary.fOtherIncomeSummaryVAT <> 0 Then
                transSummary.fOtherIncomeSummaryVAT = transSummary.fOtherIncomeSummaryVAT - totalVatableValue
                totalVatableValue = 0
            End If
        End If

    End Sub

    ''' <summary>
    ''' Recalculates other income and adds only its change to the sale total. Example: 50 before and
    ''' 80 now add 30, so repeated calls do not count income twice. It then readjusts VAT, rounds
    ''' the grand total and rebuilds the display list.
    ''' </summary>
    Friend Sub CalculateOtherIncomeSummary(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer, ByVal transComID As Integer, ByVal otherIncomeList As List(Of Data_OtherIncome), ByVal displayPromoName As Boolean, ByVal isForWebService As Boolean, ByRef transSummary As Data_TransactionSummary)
        Dim oldIncomeSummary As Decimal = transSummary.fOtherIncomeSummary + transSummary.fOtherIncomeSummaryVAT

        ' CalculateOtherIncomePrice gets the two summary income fields, and the line after it
        ' reads them as the new values.
        Call CalculateOtherIncomePrice(clsVariable, transID, transComID, otherIncomeList, transSummary.fOtherIncomeSummary, transSummary.fOtherIncomeSummaryVAT, transSummary)
        transSummary.fTotalSalePrice = transSummary.fTotalSalePrice + ((transSummary.fOtherIncomeSummary + transSummary.fOtherIncomeSummaryVAT) - oldIncomeSummary)

        ReAdjustTransactionExcludeVAT(clsVariable, transSummary, otherIncomeList)
        ' The grand total is rounded again because the income change and the VAT readjustment may
        ' have moved the sale total.
        transSummary.fGrandTotalPrice = RoundingPrice(transSummary.fTotalSalePrice, POSTotalTransactionRoundType, RoundTo.RoundTo01, POSNoDigitForRoundingDecimal)
        transSummary.DisplaySummaryList = SetDisplaySummaryList(clsVariable, displayPromoName, transSummary, otherIncomeList, isForWebService)

    End Sub

    ''' <summary>
    ''' Checks whether any order carries an N-promotion price ID that is missing from the coupon
    ''' price-promotion list; the first miss sets the flag. The calculation temp tables are reset
    ''' only when clearing is requested and there is such a miss, a non-empty coupon list, or
    ''' exactly one order.
    ''' </summary>
    Friend Sub CalculateNPromotionPriceDiscountAndAutoCouponForPriceDiscount(ByVal clsVariable As ClassGlobalVariable, ByVal clearDataInCalculateTemp As Boolean, ByVal recalculateAllDiscount As Boolean, ByRef transDetail As Data_TransactionDetail)
        Dim calculateNPromoPrice As Boolean = False

        'Check Have NPromotion Price Or Not?
        For Each oData As Data_OrderDetail In transDetail.OrderList
            If oData.iPriceNPromotionID <> 0 Then
                Dim foundPromo As Boolean = False
                For Each prData As CouponDetail_Data In transDetail.TransactionDiscountDetail.CouponPricePromotionList
                    If prData.PriceGroupID = oData.iPriceNPromotionID Then
                        foundPromo = True
                        Exit For
                    End If
                Next

                '2.2 If can not find in CouponPricePromotionList, then Recalculate all price promotion
                If foundPromo = False Then
                    calculateNPromoPrice = True
                    Exit For
                End If
            End If
        Next

        If POSSaveToLogFile Then WriteDataToLogFile("Start Calculate N Promotion Price Discount Function", "")
        If clearDataInCalculateTemp = True And (calculateNPromoPrice = True Or transDetail.TransactionDiscountDetail.CouponPricePromotionList.Count > 0 Or transDetail.OrderList.Count = 1) Then
            '4.1 DeleteCalculatePrice
            DeleteCalculatePrice(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, "")

            '4.2 InitialCalculatePrice
            POSDiscountMySQL.InitialCalculatePrice(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, POSShopID, "")


            If POSConvertNPromoToBonusProduct.IsConvertData = True Then
                '4.2.1 Delete all OrderAndNPromoConvertToBonusProduct 
                POSDiscountMySQL.DeleteDataInOrderNPromoConvertToBonusProduct(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, 0)
            End If
        End If

        '4.3 Get Bonus Product 
        If transDetail.IsSplitTransaction = False And calculateNPromoPrice = True Then
            '4.3.1 Calculate Promotion
            If calculateNPromoPrice = True And transDetail.TransactionDiscountDetail.CalculateDiscountFrom <> CalculateDiscountProductBy.Price Then
                ' Version 5 calculates in one call. Version 6 first deletes the N-promotion temp
                ' records and then runs twice, differing only in one boolean argument; the calls
                ' run in this order.
                If clsVariable.isUseNPromotionVersion5 = True Then
                    CalculateNPromotionVersion5.CalculateNPromotion(clsVariable, transDetail.TransactionID, transDetail.ComputerID, "", transDetail.SaleDate, transDetail.SaleMode, transDetail.TableID, 0, DiscountType.NPromotion_Price, transDetail.TransactionDiscountDetail.CalculateDiscountFrom, 0)
                Else
                    '4.3.1.1 Initial Data In NPromotionTemp Table 
                    'Delete All NPromotionTemp   
                    POSDiscountMySQL.DeleteNBonusPromoRecordTemp(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, "")

                    'Calculate NPromotion Type BuyForGet
                    CalculateNPromotionVersion6.CalculateNPromotion(clsVariable, transDetail, "", 0, DiscountType.NPromotion_Price, 0, 1, False, 0, Date.MinValue, Date.MinValue)

                    '4.3.1.2 Initial Data In NPromotionTemp Table 
                    CalculateNPromotionVersion6.CalculateNPromotion(clsVariable, transDetail, "", 0, DiscountType.NPromotion_Price, 0, 1, True, 0, Date.MinValue, Date.MinValue)
                End If

                'Remove and Insert all NPromotion(BonusProduct) base on the remaining data in table BonusProduct
                RemoveAndInsertAndSubmitNPromotionProduct(clsVariable, False, transDetail)

            ElseIf calculateNPromoPrice = True And transDetail.TransactionDiscountDetail.CalculateDiscountFrom = CalculateDiscountProductBy.Price Then
                ' In Price mode no N-promotion is calculated; the bonus-product price-promotion
                ' rows are deleted and the list is resynced with the bonus rows left in the
                ' database.
                POSDiscountMySQL.DeleteBonusProductPricePromotion(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID)

                'Remove and Insert all NPromotion(BonusProduct) base on the remaining data in table BonusProduct
                RemoveAndInsertAndSubmitNPromotionProduct(clsVariable, False, transDetail)
            End If
        End If
        If POSSaveToLogFile Then WriteDataToLogFile("Finish Calculate N Promotion Price Discount Function", "")

        ' Auto coupons and order-promotion records are processed on every call, even when no
        ' N-promotion was recalculated and even for split transactions.
        CheckAndCalculateAutoCouponForPromotionPriceDetail(clsVariable, transDetail, "", True, recalculateAllDiscount)
        Dim resultText As String = ""
        InsertOrderPromotionForPricePromotionAndBonusProduct(clsVariable, transDetail, resultText)
    End Sub

    ''' <summary>
    ''' The include-VAT base is first reduced to its pre-VAT value, so 107 at 7% becomes 100.
    ''' Example: no-VAT 100, exclude 0, include 107 at 10% give a base of 200 and a charge of 20.
    ''' When service charge does not include VAT, 7% VAT of 1.40 makes it 21.40 before rounding.
    ''' </summary>
    Private Function CalculateServiceCharge(ByVal orderPrice As Data_ProductPriceVAT, ByVal serviceChargePercent As Decimal) As Data_ServiceChargePrice
        Dim serviceChargePrice As New Data_ServiceChargePrice
        Dim priceIncludeVAT, servicePercent, servicePrice, priceExcludeVAT As Decimal

        If orderPrice.fPriceIncludeVAT > 0 Then
            priceIncludeVAT = (orderPrice.fPriceIncludeVAT * 100) / (100 + POSShopVAT)
        Else
            priceIncludeVAT = 0
        End If

        servicePercent = serviceChargePercent / 100
        priceExcludeVAT = (orderPrice.fPriceNoVAT + orderPrice.fPriceExcludeVAT + priceIncludeVAT) * servicePercent

        ' The shop property decides whether VAT is added on top of the service charge. When it is
        ' 1, the charge is already VAT-inclusive and servicePrice stays 0.
        If POSShopProperty.Item("IsServiceChargeIncludeVAT") <> 1 Then
            servicePrice = (priceExcludeVAT * POSShopVAT) / 100
            servicePrice = Format(RoundingPrice(servicePrice, POSVATRoundType, RoundTo.RoundTo01, POSNoDigitForRoundingDecimal), GetDecimalPositionString(POSNoDecimalDigitForCalculateVAT))
        Else
            servicePrice = 0
        End If

        serviceChargePrice.fServiceChargePrice = Format(priceExcludeVAT + servicePrice, GetDecimalPositionString(POSNoDecimalDigitForCalculateVAT))
        ' The combined price is rounded with the service-charge rule after the VAT step was
        ' rounded with the VAT rule, so the two rules can differ.
        serviceChargePrice.fServiceChargePrice = Format(RoundingPrice(serviceChargePrice.fServiceChargePrice, POSServiceChargeRoundType, RoundTo.RoundTo01, POSNoDigitForRoundingDecimal), GetDecimalPositionString(POSNoDecimalDigitForCalculateVAT))

        ' The without-VAT part is derived from the rounded price and the VAT part is what remains,
        ' so both parts always add back to the price. With VAT-inclusive service charge, all of it
        ' counts as without-VAT.
        If POSShopProperty.Item("IsServiceChargeIncludeVAT") <> 1 Then
            serviceChargePrice.fServiceChargeWithoutVAT = Format(CalculateProductPriceExcludeVATWithDecimalPosition(serviceChargePrice.fServiceChargePrice, POSShopVAT, POSNoDecimalDigitForCalculateVAT), GetDecimalPositionString(POSNoDecimalDigitForCalculateVAT))
            serviceChargePrice.fServiceChargeExcludeVAT = serviceChargePrice.fServiceChargePrice - serviceChargePrice.fServiceChargeWithoutVAT
        Else
            serviceChargePrice.fServiceChargeWithoutVAT = serviceChargePrice.fServiceChargePrice
            serviceChargePrice.fServiceChargeExcludeVAT = 0
        End If

        Return serviceChargePrice
    End Function

    ''' <summary>
    ''' Submits the orders and prints or saves the job order, retrying up to five times. resultText
    ''' names the current step so that an error message shows where it failed. An out-of-stock check
    ''' or a print call that returns False ends at once without retry. On success resultText is
    ''' cleared.
    ''' </summary>
    Friend Function SubmitAndPrintProduct(ByVal clsVariable As ClassGlobalVariable, ByVal printOrder As Boolean, ByVal submitStaff As Data_StaffDetail, ByVal refreshDiscount As Boolean, ByRef transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        Dim bComplete As Boolean = False
        Dim intCount As Integer = 0

        Do While bComplete = False
            Try
                'Check Out Of Stock For Full Menu Set For Buffet Shop
                If POSBuffet_SaveNoCustomerByBuffetProductType <> 0 Then
                    resultText = "Set Customer No From Buffet Product"
                    SetNoCustomerByBuffetProductForBuffetShop(clsVariable, transDetail)
                End If

                'Refresh Coupon And Discount
                If refreshDiscount = True Then
                    ' Promotions that depend on submit time are recalculated first, so the full
                    ' refresh that follows sees them.
                    If POSCalculatePromotionBaseOnSubmitDateTime = True Then
                        'Recalculate All Discount that Base On SubmitDateTime
                        resultText = "Refresh Price Promotion When Submit Order"
                        If POSSaveToLogFile Then WriteDataToLogFile("Refresh Price Promotion When Submit Order (Promotion Base On SubmitDateTime)", "")
                        ReCalculatePricePromotionWhenSubmitOrder(clsVariable, transDetail)
                    End If

                    resultText = "Refresh Discount Price"
                    If POSSaveToLogFile Then WriteDataToLogFile("Refresh Discount Price Before Submit And Print JobOrder", "")

                    ' Recalculates every discount without reloading discount detail. Its own
                    ' five-attempt loop rethrows into this loop's catch, which counts one failure.
                    RefreshDiscountPrice(clsVariable, False, True, transDetail)
                    'will submit bonus product if unsubmit
                    CheckAndSubmitUnSubmitBonusOrder(clsVariable, transDetail)
                End If

                If POSOutOfStockType = OutOfStockProduct.CountDownStock Then
                    If POSSaveToLogFile Then WriteDataToLogFile("Check Out Of Stock For Count Down Stock", "")

                    ' For count-down stock, a shortage stops the submit here and returns False;
                    ' the check fills resultText.
                    If CheckOutOfStockProductForCountDownStockBeforeSubmitOrder(clsVariable, transDetail, resultText) = False Then
                        Return False
                    End If
                End If

                'Submit And Print Product
                resultText = "Submit And Print Job Order. "
                If POSSaveToLogFile Then
                    If printOrder Then
                        WriteDataToLogFile("Start Submit And Print Product Function : Print Order", "")
                    Else
                        WriteDataToLogFile("Start Submit And Print Product Function : Save Order", "")
                    End If
                End If

                ' printOrder False is passed as the save-only flag, so the same call either prints
                ' or only saves the job order.
                If clsVariable.clsPrintJobOrder.SubmitAndPrintProduct(transDetail.TransactionID, transDetail.ComputerID, transDetail.SaleMode, transDetail.TableID, submitStaff.iStaffID, submitStaff.szStaffCode, submitStaff.szStaffFirstName, submitStaff.szStaffLastName, transDetail.SaleDate, POSComputerID, transDetail.IsSplitTransaction, printOrder = False, resultText) = False Then
                    Return False
                End If

                ' When program property 82 is 2, a bill reference number is fetched once and kept;
                ' one already held is not fetched again.
                If GetProgramPropertyValue(POSProgramPropertyList, 82, 0) = 2 And transDetail.BillDetailReferenceNo = 0 Then
                    transDetail.BillDetailReferenceNo = POSDBSQLFront.POSManageTransaction.GetBillDetailReferenceNo(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, True)
                End If

                'Set Value In List
                resultText = "Update Image In Listview. "
                ' The list statuses are updated in memory to match the submit, without reloading:
                ' status 2 becomes 1 and status 7 becomes 5.
                For Each oData As Data_OrderDetail In transDetail.OrderList
                    'Update Status
                    Select Case oData.iOrderStatus
                        Case 2
                            oData.iOrderStatus = 1
                        Case 7
                            oData.iOrderStatus = 5
                    End Select
                Next

                'Refresh Coupon And Discount
                If refreshDiscount = True Then
                    ' Order promotions and the summary are rebuilt after the status change,
                    ' because the unsubmitted price depends on order status.
                    InsertOrderPromotionForPricePromotionAndBonusProduct(clsVariable, transDetail, resultText)
                    transDetail.TransactionSummary = CalculateAndDisplayTransactionSummaryForTransaction(clsVariable, transDetail, True)

                End If

                If POSSaveToLogFile Then WriteDataToLogFile("Finish Submit And Print Product Function", "")
                bComplete = True

            Catch ex As Exception
                intCount = intCount + 1
                resultText = "Error At SubmitAndPrintProduct. At " & resultText & vbLf & ex.ToString
                InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, resultText)

                If intCount > 4 Then
                    Return False
                End If
            End Try
        Loop
        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Builds the ordered label and value rows of the summary panel. Template programs show only
    ''' the product count. Others show subtotal, unsubmitted price, discounts as negative values,
    ''' service charge, other income, VAT, exempt tax, grand total, product count and an optional
    ''' print count. The third argument is True only for the unsubmitted, exempt and
    ''' unsubmitted-grand-total rows.
    ''' </summary>
    Friend Function SetDisplaySummaryList(ByVal clsVariable As ClassGlobalVariable, ByVal isDisplayPromotionName As Boolean, ByVal transSummary As Data_TransactionSummary, ByVal otherIncomeList As List(Of Data_OtherIncome), ByVal isForWebService As Boolean) As List(Of Data_DisplayColumnAndValue)
        Dim dspValueList As New List(Of Data_DisplayColumnAndValue)
        Dim displayText As String
        Dim otherIncomeText As String
        Dim oDiscountPromo As Data_DiscountSummaryByPromotionName
        Dim vatPrice As Decimal

        Select Case POSFrontProgramFor
            Case ProgramFor.Template
                '1. Show Subtotal
                displayText = POSLanguageFunction.GetLanguageText(5, 9, "จำนวนสินค้า")
                dspValueList.Add(Data_DisplayColumnAndValue.NewDisplayColumnAndValue(displayText, transSummary.fTotalProductAmount, False))

            Case Else
                '1. Show Subtotal
                displayText = POSLanguageFunction.GetLanguageText(5, 2, "ราคารวม")
                dspValueList.Add(Data_DisplayColumnAndValue.NewDisplayColumnAndValue(displayText, transSummary.fSubTotalPrice, False))

                'Unsubmit Price
                If transSummary.fUnSubmitPrice <> 0 Then
                    displayText = POSLanguageFunction.GetLanguageText(5, 37, "ราคาไม่confirm")
                    dspValueList.Add(Data_DisplayColumnAndValue.NewDisplayColumnAndValue(displayText, transSummary.fUnSubmitPrice, True))
                End If

                '2. Show Discount
                If isDisplayPromotionName = True Then
                    If transSummary.fDiscount_Summary <> 0 And transSummary.SummaryByPromotionNameList.Count > 0 Then
                        For Each oDiscountPromo In transSummary.SummaryByPromotionNameList
                            dspValueList.Add(Data_DisplayColumnAndValue.NewDisplayColumnAndValue(oDiscountPromo.PromotionName, oDiscountPromo.PromotionDiscountPrice * -1, False))
                        Next

                    ElseIf transSummary.fDiscount_Summary <> 0 And transSummary.SummaryByPromotionNameList.Count = 0 Then
                        displayText = POSLanguageFunction.GetLanguageText(5, 3, "ส่วนลด")
                        dspValueList.Add(Data_DisplayColumnAndValue.NewDisplayColumnAndValue(displayText, transSummary.fDiscount_Summary * -1, False))
                    End If

                ElseIf transSummary.fDiscount_Summary <> 0 Then
                    displayText = POSLanguageFunction.GetLanguageText(5, 3, "ส่วนลด")
                    dspValueList.Add(Data_DisplayColumnAndValue.NewDisplayColumnAndValue(displayText, transSummary.fDiscount_Summary * -1, False))
                End If

                'Vatable
                Select Case POSShopProperty.Item("DisplayReceiptVATableType")
                    ' Type 2 shows service charge without VAT and one combined VAT line:
                    ' service-charge VAT plus product exclude VAT plus other-income VAT. Example:
                    ' 1.40 + 14 + 0 gives 15.40. Other types show service charge and other income
                    ' with VAT included, and only product exclude VAT on its own line.
                    Case 2  'Exclude VAT
                        If transSummary.ServiceCharge.fServiceChargeWithoutVAT > 0 Then
                            ' For this retail main-system setting, the label also shows the
                            ' configured rate as a percentage.
                            If POSMainSystemCompany = MainSystemForCompany.PRIBEBEXRetail Then
                                displayText = POSLanguageFunction.GetLanguageText(5, 4, "Service charge") & " " & Format(POSServiceCharge, StringFormat_Price) & " %"
                            Else
                                displayText = POSLanguageFunction.GetLanguageText(5, 4, "Service charge")
                            End If
                            dspValueList.Add(Data_DisplayColumnAndValue.NewDisplayColumnAndValue(displayText, transSummary.ServiceCharge.fServiceChargeWithoutVAT, False))
                        End If

                        If transSummary.fOtherIncomeSummary > 0 Then
                            ' A single income line uses its own display name; two or more share
                            ' the generic label.
                            If otherIncomeList.Count = 1 Then
                                otherIncomeText = otherIncomeList(0).IncomeDisplayName
                            Else
                                otherIncomeText = POSLanguageFunction.GetLanguageText(5, 44, "ค่าอื่น ๆ")
                            End If
                            dspValueList.Add(Data_DisplayColumnAndValue.NewDisplayColumnAndValue(otherIncomeText, transSummary.fOtherIncomeSummary, False))
                        End If


                        vatPrice = transSummary.ServiceCharge.fServiceChargeExcludeVAT + transSummary.TransactionProductVAT.fPriceExcludeVAT + transSummary.fOtherIncomeSummaryVAT
                        If vatPrice > 0 Then
                            If POSMainSystemCompany = MainSystemForCompany.PRIBEBEXRetail Then
                                displayText = POSLanguageFunction.GetLanguageText(5, 5, "VAT") & " " & Format(POSShopVAT, StringFormat_Price) & " %"
                            Else
                                displayText = POSLanguageFunction.GetLanguageText(5, 5, "VAT")
                            End If
                            dspValueList.Add(Data_DisplayColumnAndValue.NewDisplayColumnAndValue(displayText, vatPrice, False))
                        End If

                    Case Else
                        If transSummary.ServiceCharge.fServiceChargePrice > 0 Then
                            If POSMainSystemCompany = MainSystemForCompany.PRIBEBEXRetail Then
                                displayText = POSLanguageFunction.GetLanguageText(5, 6, "Service charge") & " " & Format(POSServiceCharge, StringFormat_Price) & " %"
                            Else
                                displayText = POSLanguageFunction.GetLanguageText(5, 6, "Service charge")
                            End If
                            dspValueList.Add(Data_DisplayColumnAndValue.NewDisplayColumnAndValue(displayText, transSummary.ServiceCharge.fServiceChargePrice, False))
                        End If


                        If transSummary.fOtherIncomeSummary > 0 Then
                            If otherIncomeList.Count = 1 Then
                                otherIncomeText = otherIncomeList(0).IncomeDisplayName
                            Else
                                otherIncomeText = POSLanguageFunction.GetLanguageText(5, 44, "ค่าอื่น ๆ")
                            End If
                            vatPrice = transSummary.fOtherIncomeSummary + transSummary.fOtherIncomeSummaryVAT
                            dspValueList.Add(Data_DisplayColumnAndValue.NewDisplayColumnAndValue(otherIncomeText, vatPrice, False))
                        End If

                        If transSummary.TransactionProductVAT.fPriceExcludeVAT > 0 Then
                            If POSMainSystemCompany = MainSystemForCompany.PRIBEBEXRetail Then
                                displayText = POSLanguageFunction.GetLanguageText(5, 7, "Exl. VAT") & " " & Format(POSShopVAT, StringFormat_Price) & " %"
                            Else
                                displayText = POSLanguageFunction.GetLanguageText(5, 7, "Exl. VAT")
                            End If

                            dspValueList.Add(Data_DisplayColumnAndValue.NewDisplayColumnAndValue(displayText, transSummary.TransactionProductVAT.fPriceExcludeVAT, False))
                        End If

                End Select
                'EX tex
                If transSummary.fExemptVAT <> 0 Then
                    displayText = "Exempt Tax"
                    dspValueList.Add(Data_DisplayColumnAndValue.NewDisplayColumnAndValue(displayText, transSummary.fExemptVAT * -1, True))
                End If

                '4. Show Grand Total
                displayText = POSLanguageFunction.GetLanguageText(5, 8, "ราคารวมทั้งหมด")
                If transSummary.fUnSubmitPrice <> 0 Then
                    dspValueList.Add(Data_DisplayColumnAndValue.NewDisplayColumnAndValue(displayText, transSummary.fGrandTotalPrice, True))
                Else
                    dspValueList.Add(Data_DisplayColumnAndValue.NewDisplayColumnAndValue(displayText, transSummary.fGrandTotalPrice, False))
                End If

                '5. Show Amount And No Print Order
                displayText = POSLanguageFunction.GetLanguageText(5, 9, "จำนวนสินค้า")
                dspValueList.Add(Data_DisplayColumnAndValue.NewDisplayColumnAndValue(displayText, transSummary.fTotalProductAmount, False))

                ' When program property 22 is 1 and the call is not for the web service, the count
                ' of print records is read from the database for the last line.
                If GetProgramPropertyValue(POSProgramPropertyList, 22, 0) = 1 And isForWebService = False Then
                    displayText = POSLanguageFunction.GetLanguageText(5, 10, "บิลพิมพ์ที่ครัว")
                    dspValueList.Add(Data_DisplayColumnAndValue.NewDisplayColumnAndValue(displayText, POSTransactionSummaryMySQL.GetNumberOfPrintRecordNo(clsVariable.POSDBUtil, clsVariable.POSConn, transSummary.TransactionID, transSummary.ComputerID), False))
                End If

        End Select

        Return dspValueList

    End Function

    ''' <summary>
    ''' Rebuilds orderList from a deposit transaction's orders through the same conversion as normal
    ''' orders. The Integer argument is passed where the calculate-by value is expected. It always
    ''' returns True; exceptions reach the caller.
    ''' </summary>
    Friend Function RefreshDepositOrderList(ByVal clsVariable As ClassGlobalVariable, ByVal depositTransID As Integer, ByVal depositTransComID As Integer, ByVal calDiscountFrom As Integer, ByRef orderList As List(Of Data_OrderDetail)) As Boolean
        Dim dtOrder As DataTable

        dtOrder = GetDepositOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, depositTransID, depositTransComID, GetCurrentLangIDForProductName, POSLangIDForProductNameIn2dScreen, dtProductField, POSComputerID)

        InsertOrderIntoOrderList(clsVariable, calDiscountFrom, depositTransID, depositTransComID, dtOrder, False, True, orderList)

        Return True
    End Function

    ''' <summary>
    ''' Fills a new list with orders and their process state. When asked to include the whole table
    ''' and a table is given, it first adds other transactions that still have unprocessed rows for
    ''' that table on the current date. The result reflects only the load for the requested
    ''' transaction; earlier results are ignored.
    ''' </summary>
    Friend Function GetOrderDetailAndProcessList(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer, ByVal transComID As Integer, ByVal isInFrontTable As Boolean, ByVal tableID As Integer, ByVal includeAllProcessOrderFromThisTable As Boolean, ByRef orderAndProcessList As List(Of Data_OrderAndProcessDetail)) As Boolean
        'Insert Data Into List, Then Create Column CheckUpdateInDB To Check Which Data Need Update To DB
        orderAndProcessList = New List(Of Data_OrderAndProcessDetail)

        Dim j As Integer
        Dim dtTemp As DataTable
        Dim dtPreProcessList As DataTable
        Dim rTemp() As DataRow
        Dim bHasInDB As Boolean
        Dim strOrderDetailIDList As String

        If POSSaveToLogFile Then WriteDataToLogFile("Start Get Current Order And Process Detail", "")

        'check for fix bug add order list in seat = 0 which include order from other seat which not show in this transaction because the order in this transaction has been void.
        'Show order from all seat in this table
        If includeAllProcessOrderFromThisTable = True And tableID <> 0 Then
            dtPreProcessList = POSOrderMySQL.GetAllUnProcessFromOrderProcessDetail(clsVariable.POSDBUtil, clsVariable.POSConn, POSShopID, FormatDateForMySQL(POSCurrentDate), tableID, transID, transComID)
            For i = 0 To dtPreProcessList.Rows.Count - 1
                ' The first unprocessed row of each TransactionID and ComputerID pair collects
                ' every row of that pair and marks them all processed. Example: rows for (10,1),
                ' (10,1) and (11,1) give two loads, not three.
                If dtPreProcessList.Rows(i).Item("AlreadyProcess") = 0 Then
                    strOrderDetailIDList = ""
                    rTemp = dtPreProcessList.Select("TransactionID = " & dtPreProcessList.Rows(i).Item("TransactionID") & " AND ComputerID = " & dtPreProcessList.Rows(i).Item("ComputerID"))

                    For j = 0 To rTemp.Length - 1
                        strOrderDetailIDList = strOrderDetailIDList & rTemp(j).Item("OrderDetailID") & ", "
                        rTemp(j).Item("AlreadyProcess") = 1
                    Next

                    If strOrderDetailIDList <> "" Then
                        strOrderDetailIDList = Mid(strOrderDetailIDList, 1, Len(strOrderDetailIDList) - 2)

                        'Check have TransactionDetail in FrontEndTable or BackEndTable
                        dtTemp = GetTransactionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, dtPreProcessList.Rows(i).Item("TransactionID"), dtPreProcessList.Rows(i).Item("ComputerID"), True)
                        ' A transaction found by GetTransactionDetail is read from the front order
                        ' tables; otherwise its orders are read from completed transactions.
                        If dtTemp.Rows.Count = 0 Then
                            bHasInDB = False
                        Else
                            bHasInDB = True
                        End If
                        InsertDataIntoOrderDetailAndProcessList(clsVariable, dtPreProcessList.Rows(i).Item("TransactionID"), dtPreProcessList.Rows(i).Item("ComputerID"), strOrderDetailIDList, bHasInDB, orderAndProcessList)
                    End If
                End If
            Next
        End If

        Return InsertDataIntoOrderDetailAndProcessList(clsVariable, transID, transComID, "", isInFrontTable, orderAndProcessList)
    End Function

    ''' <summary>
    ''' Loads one transaction's orders (those of the orderID list, or all when it is empty), from the
    ''' front tables or from completed transactions, and appends one entry per order. The load is
    ''' tried three times and returns False after that.
    ''' Process status defaults to 1 when no checker system is set or no process row is found.
    ''' </summary>
    Private Function InsertDataIntoOrderDetailAndProcessList(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer, ByVal transComID As Integer, ByVal orderID As String, ByVal isInFrontTable As Boolean, ByRef orderAndProcessList As List(Of Data_OrderAndProcessDetail)) As Boolean
        If POSSaveToLogFile Then WriteDataToLogFile("Insert Order And Process Detail From TransactionID = " & transID & ", ComputerID = " & transComID, "")

        'Declare All Variable
        Dim foodPrice As Decimal
        ' Both tables are created empty here, but only dtOrderDetail is always replaced;
        ' dtJobOrder is set again in every branch below.
        Dim dtOrderDetail, dtJobOrder As New DataTable
        Dim processStatus As Integer
        Dim productName As String
        Dim submitDateTime, finishTime, insertDateTime, printDateTime As Date
        Dim rProcess As DataRow()
        Dim dtProcess As DataTable
        Dim productTotalPriceRoundingType As RoundType

        Dim bComplete As Boolean = False
        Dim intCount As Integer = 0

        '1. Get Order Detail 
        Do While bComplete = False
            Try
                'IsFrontTable  = False mean that Check In BackEnd Table
                'Add TransactionID = 0 Mean Select All
                If isInFrontTable = True Then
                    ' A non-empty orderID limits the rows to that comma-separated list. Each
                    ' failure is logged with the source tables, and the third failure returns
                    ' False.
                    dtOrderDetail = GetCurrentOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, orderID, POSComputerID, False, GetCurrentLangIDForProductName, POSLangIDForProductNameIn2dScreen, dtProductField)
                Else
                    dtOrderDetail = GetCurrentOrderDetailFromCompleteTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, orderID, POSComputerID, False, GetCurrentLangIDForProductName, POSLangIDForProductNameIn2dScreen, dtProductField)
                End If
                bComplete = True

            Catch ex As Exception
                intCount = intCount + 1
                Dim strError As String = "Error At GetTransactionOrderAndProcessList For TransactionID = " & transID & ", ComputerID = " & transComID
                If isInFrontTable = True Then
                    strError = strError & ", FromFrontTable = TRUE "
                Else
                    strError = strError & ", FromFrontTable = FALSE "
                End If
                strError = strError & ":" & ex.ToString
                InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, strError)

                If intCount > 2 Then
                    Return False
                End If
            End Try
        Loop

        '3. Get JobOrderDetail
        If POSJobOrderToDBFeature <> 0 Then
            dtJobOrder = POSOrderMySQL.GetPrintJobOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, "", True)
        Else
            dtJobOrder = New DataTable
        End If

        '4. Get OrderProcess Detail
        Select Case POSShopProperty.Item("HasCheckerSystem")
            ' Process rows are loaded only when the shop property HasCheckerSystem is 1 or 2;
            ' otherwise an empty table leaves every order at the default.
            Case 2, 1
                dtProcess = POSOrderMySQL.GetOrderProcessDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, POSShopID, isInFrontTable)
            Case Else
                dtProcess = New DataTable
        End Select

        '2. Add Data Into List
        For i = 0 To dtOrderDetail.Rows.Count - 1
            If dtOrderDetail.Rows(i).Item("OrderStatusID") <> 5 Then   'this order has been void
                productName = dtOrderDetail.Rows(i).Item("ProductName")
            Else
                productName = "* " & dtOrderDetail.Rows(i).Item("ProductName")
            End If

            ' The unit price is always Price here, with no switch on the discount mode, unlike
            ' InsertOrderIntoOrderList.
            foodPrice = dtOrderDetail.Rows(i).Item("Price")
            If IsDBNull(dtOrderDetail.Rows(i).Item("SubmitOrderDateTime")) = True Then
                dtOrderDetail.Rows(i).Item("SubmitOrderDateTime") = Date.MinValue
            End If
            submitDateTime = CDate(dtOrderDetail.Rows(i).Item("SubmitOrderDateTime"))
            insertDateTime = Date.MinValue
            printDateTime = Date.MinValue

            ' Insert and print times come from the job-order row when one exists; null columns and
            ' missing rows leave Date.MinValue.
            If POSJobOrderToDBFeature <> 0 Then
                rProcess = dtJobOrder.Select("OrderDetailID = " & dtOrderDetail.Rows(i).Item("OrderID"))
                If rProcess.Count <> 0 Then
                    If IsDBNull(rProcess(0).Item("InsertDateTime")) = False Then insertDateTime = rProcess(0).Item("InsertDateTime")
                    If IsDBNull(rProcess(0).Item("PrintDateTime")) = False Then printDateTime = rProcess(0).Item("PrintDateTime")
                End If
            End If

            processStatus = 1
            finishTime = Date.MinValue
            If dtProcess.Rows.Count <> 0 Then
                ' A matching process row supplies the status and, when not null, the finish time;
                ' the first match is used.
                rProcess = dtProcess.Select("OrderID = " & dtOrderDetail.Rows(i).Item("OrderID"))
                If rProcess.Count <> 0 Then
                    If IsDBNull(rProcess(0).Item("FinishDateTime")) = False Then finishTime = CDate(rProcess(0).Item("FinishDateTime"))
                    processStatus = rProcess(0).Item("ProcessStatus")
                End If
            End If

            productTotalPriceRoundingType = SetRoundingTypeVariable(dtOrderDetail.Rows(i).Item("ProductTotalPriceRoundingType"))

            ' The line total is Price times Amount, rounded with the row rule. Example: 45.5 times
            ' 2 gives 91.00. Each date is passed both as a value and as a JSON string.
            orderAndProcessList.Add(Data_OrderAndProcessDetail.NewOrderAndProcessDetailData(dtOrderDetail.Rows(i).Item("TransactionID"), dtOrderDetail.Rows(i).Item("ComputerID"), dtOrderDetail.Rows(i).Item("OrderID"), dtOrderDetail.Rows(i).Item("StaffID"), dtOrderDetail.Rows(i).Item("ProductID"), dtOrderDetail.Rows(i).Item("ProductCode"), dtOrderDetail.Rows(i).Item("ProductName"), dtOrderDetail.Rows(i).Item("ProductScreenName"), dtOrderDetail.Rows(i).Item("ProductName1"), dtOrderDetail.Rows(i).Item("ProductName2"), dtOrderDetail.Rows(i).Item("ProductName3"), dtOrderDetail.Rows(i).Item("Amount"), RoundingPrice(foodPrice * dtOrderDetail.Rows(i).Item("Amount"), productTotalPriceRoundingType, RoundTo.RoundTo01, POSNoDigitForRoundingDecimal), foodPrice, dtOrderDetail.Rows(i).Item("RetailPrice"), dtOrderDetail.Rows(i).Item("OrderStatusID"), dtOrderDetail.Rows(i).Item("VATType"), dtOrderDetail.Rows(i).Item("ProductSetType"), dtOrderDetail.Rows(i).Item("HasServiceCharge"), processStatus, submitDateTime, finishTime, insertDateTime, printDateTime, JSon_ReturnStringFromDateTime(submitDateTime), JSon_ReturnStringFromDateTime(finishTime), JSon_ReturnStringFromDateTime(insertDateTime), JSon_ReturnStringFromDateTime(printDateTime)))
        Next

        Return True
    End Function

    ''' <summary>
    ''' Counts the units waiting for processing at one seat. Rows of this transaction whose SeatID
    ''' matches and whose ProcessStatus is 0 add their ProductAmount. Example: waiting rows of 2 and
    ''' 3 give 5, and rows of any other status add nothing. A seat with no rows gives 0.
    ''' </summary>
    Friend Function GetCurrentNoOfProcessOrder(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer, ByVal transComID As Integer, ByVal seatID As Integer, ByVal isInFrontTable As Boolean) As Integer
        Dim dtTemp = POSOrderMySQL.GetOrderProcessDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, POSShopID, isInFrontTable)
        Dim processAmount As Integer = 0

        For i = 0 To dtTemp.Rows.Count - 1
            If dtTemp.Rows(i).Item("SeatID") = seatID Then

                If dtTemp.Rows(i).Item("ProcessStatus") = 0 Then
                    processAmount = processAmount + dtTemp.Rows(i).Item("ProductAmount")
                End If
            End If
        Next

        Return processAmount
    End Function

End Module
