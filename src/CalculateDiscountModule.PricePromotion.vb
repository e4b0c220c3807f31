' Re-prices submitted orders against the price promotions valid at the server's current time, and
' filters promotion and order tables by time window, weekday and day of month.
' ReCalculatePricePromotionWhenSubmitOrder queries product rows, asks RetrievePricePromotion for
' each product and sale mode, and writes changed promotion prices back through POSDiscountMySQL.
' GetSelectPromotionIndex prunes a promotion table through FilterOnlyMatchPromotionDataTable and
' lets the user pick when several rows remain. Every time-window check goes through
' IsMatchPromotionTime, which handles windows that cross midnight. The filter routines remove
' non-matching rows from the caller's DataTable in place.
Imports POSDBSQLFront.POSUtilSQL
Imports pRoMiSeUtil
Imports POSTypeClass
Imports FrontUtil.clsUtilData

Partial Module CalculateDiscountModule

    ''' <summary>
    ''' Only orders with status 2 or 6, discount allowed and a real product are candidates. An order
    ''' is re-priced only when its unit retail price still equals the current retail price but its
    ''' promotion IDs differ from the ones valid now.
    ''' </summary>
    Public Sub ReCalculatePricePromotionWhenSubmitOrder(ByVal clsVariable As ClassGlobalVariable, ByRef transDetail As POSTypeClass.Data_TransactionDetail)
        Dim j, i As Integer
        Dim k() As Integer
        Dim IncludeKeyNoBarcode As Boolean
        Dim TempStr As String
        Dim dtItemPriceUpdateForCalculateP As DataTable
        Dim colOtherCheckPricePromotion As Hashtable
        Dim dataPriceCalculate As POSTypeClass.ProductPriceAndPromotion_Data
        Dim order As POSTypeClass.Data_OrderDetail
        Dim CheckDateTime As Date
        Dim strCheckDateTime As String
        TempStr = ""
        j = 0
        ' An empty array, so k.Count is 0 before the first ReDim Preserve below.
        ReDim k(-1)
        For i = 0 To transDetail.OrderList.Count - 1
            order = transDetail.OrderList(i)
            If order.iOrderStatus = 2 Or order.iOrderStatus = 6 Then
                If (order.iDiscountAllow = 1 And order.iProductID <> 0) Then
                    TempStr = TempStr & order.iOrderID & ", "
                    ' Grows k by one and stores the order's index in OrderList, so the second loop
                    ' can return to exactly the collected orders.
                    ReDim Preserve k(k.Count)
                    k(k.Count - 1) = i
                End If
            End If
        Next
        ' No candidate orders means no query and no update.
        If TempStr = "" Then Exit Sub
        ' Drops the trailing ", ", e.g. "12, 15, " becomes "12, 15", giving an ID list for the
        ' query.
        TempStr = Mid(TempStr, 1, Len(TempStr) - 2)
        IncludeKeyNoBarcode = False
        If POSSaveToLogFile = True Then WriteDataToLogFile("Get ProductID For ReCalculatePricePromotion (By SubmitDateTime) : No Order = " & CStr(k.Count), "")
        dtItemPriceUpdateForCalculateP = POSDiscountMySQL.GetProductIDFromOrderDetailForReCalculatePricePromotion(clsVariable.POSDBUtil, _
                                                                                                clsVariable.POSConn, _
                                                                                                transDetail.TransactionID, _
                                                                                                transDetail.ComputerID, _
                                                                                                TempStr)
        ' Server time, not local time, decides which promotions apply, and the same value is
        ' stored on every updated order.
        CheckDateTime = GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
        strCheckDateTime = pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(CheckDateTime)
        If POSSaveToLogFile = True Then WriteDataToLogFile("Start Check Price and Submit Date Time", "")
        colOtherCheckPricePromotion = New Hashtable
        For j = 0 To dtItemPriceUpdateForCalculateP.Rows.Count - 1
            dataPriceCalculate = New ProductPriceAndPromotion_Data
            dataPriceCalculate.RetailPrice = dtItemPriceUpdateForCalculateP.Rows(j).Item("RetailPrice")
            dataPriceCalculate.DiscountAllow = dtItemPriceUpdateForCalculateP.Rows(j).Item("DiscountAllow")
            ' RetrievePricePromotion fills SalePrice, promotion IDs and amount type into
            ' dataPriceCalculate for this product, sale mode and time.
            RetrievePricePromotion(clsVariable, dtItemPriceUpdateForCalculateP.Rows(j).Item("ProductID"), dtItemPriceUpdateForCalculateP.Rows(j).Item("SaleMode"), CheckDateTime, dataPriceCalculate)
            TempStr = dtItemPriceUpdateForCalculateP.Rows(j).Item("ProductID") & "|" & dtItemPriceUpdateForCalculateP.Rows(j).Item("SaleMode")
            ' Hashtable.Add throws on a repeated key, so the query must return at most one row per
            ' ProductID and SaleMode pair.
            colOtherCheckPricePromotion.Add(TempStr, dataPriceCalculate)
        Next
        For i = 0 To k.Count - 1
            order = transDetail.OrderList(k(i))
            If order.iProductSetType = -6 Or order.iProductSetType = -1 Then Continue For 'Set To Console
            TempStr = order.iProductID & "|" & order.iSaleMode
            If colOtherCheckPricePromotion.Contains(TempStr) Then
                dataPriceCalculate = colOtherCheckPricePromotion(TempStr)
                ' A changed retail price blocks the update, so only the promotion part is
                ' refreshed, never the base price.
                If (order.iDiscountAllow = 1 And order.fRetailPricePerUnit = dataPriceCalculate.RetailPrice) And _
                    (order.iPricePromotionID <> dataPriceCalculate.PromotionPriceID Or order.iPriceNPromotionID <> dataPriceCalculate.PromotionNPriceID) Then
                    order.fPricePerUnit = dataPriceCalculate.SalePrice
                    ' Total is rebuilt from the new unit price, e.g. SalePrice 80 with fAmount 3
                    ' gives 240.
                    order.fTotalPrice = dataPriceCalculate.SalePrice * order.fAmount
                    order.iDiscountAllow = dataPriceCalculate.DiscountAllow
                    order.iPricePromotionID = dataPriceCalculate.PromotionPriceID
                    order.iPriceNPromotionID = dataPriceCalculate.PromotionNPriceID
                    order.iPromotionAmountType = dataPriceCalculate.PromotionAmountType
                    ' The database row gets the same values just set on the in-memory order, plus
                    ' the check time.
                    POSDiscountMySQL.UpdatePricePromotionInOrderDetailWhenSubmitOrder(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, order.iOrderID, order.fPricePerUnit, order.iDiscountAllow, order.iPricePromotionID, order.iPriceNPromotionID, strCheckDateTime)
                End If
            End If
        Next
        If POSSaveToLogFile = True Then WriteDataToLogFile("Finish Check Price and Submit Date Time", "")
    End Sub
    ''' <summary>
    ''' Percent limit wins over amount limit. E.g. price 200 with 10 percent gives 180; with percent
    ''' 0 and amount 30 gives 170; with both 0 gives 200.
    ''' </summary>
    Friend Function GetProductMinimumPrice(ByVal mainPrice As Decimal, ByVal limitDiscountPercent As Decimal, ByVal limitDiscountAmount As Decimal) As Decimal
        If limitDiscountPercent <> 0D Then Return mainPrice - ((mainPrice * limitDiscountPercent) / 100)
        If limitDiscountAmount <> 0D Then Return mainPrice - limitDiscountAmount
        Return mainPrice
    End Function
    ''' <summary>
    ''' Returns -1 when nothing matches, 0 when one row matches, otherwise the index chosen in the
    ''' dialog. The index refers to the filtered table, since the rows are removed from the caller's
    ''' table.
    ''' </summary>
    Public Function GetSelectPromotionIndex(ByRef dtPromotionDetail As DataTable, transactionDateTime As Date, filterPromoType As FilterPromoAmountType, skipFilterPromotionByTime As Boolean) As Integer
        If dtPromotionDetail.Rows.Count = 0 Then Return -1
        FilterOnlyMatchPromotionDataTable(dtPromotionDetail, transactionDateTime, filterPromoType, skipFilterPromotionByTime)
        If dtPromotionDetail.Rows.Count = 0 Then Return -1
        If dtPromotionDetail.Rows.Count = 1 Then Return 0
        ' The form is disposed when the Using block ends, after its selected index has been read.
        Using frmSelect As New frmSelectPromotion(dtPromotionDetail)
            frmSelect.ShowDialog()
            Return frmSelect.SelectPromotionIndex
        End Using
    End Function
    ''' <summary>
    ''' A row survives only if it passes the amount-type filter, the time window and then the
    ''' weekday or month-day list. Rows failing any step are removed from the passed table.
    ''' </summary>
    Private Function FilterOnlyMatchPromotionDataTable(ByVal dtPromotionDetail As DataTable, transactionDateTime As Date, filterAmountType As FilterPromoAmountType, skipFilterPromotionByTime As Boolean) As DataTable
        Dim i As Short
        Dim fromHour, fromMinute, toHour, toMinute As Integer
        Dim MatchTime, MatchTimeOneDay As Boolean
        Dim promoTime As Date
        Dim TempStr, MonthChecking, DaysChecking As String
        For i = 0 To dtPromotionDetail.Rows.Count - 1
            ' The For bound is computed once, so after removals the index can reach the new row
            ' count; this exits before reading past the end.
            If (i = dtPromotionDetail.Rows.Count) Then Exit For
            MatchTime = False
            MatchTimeOneDay = False
            Select Case filterAmountType
                Case FilterPromoAmountType.IncludeAllAmountType
                    MatchTime = True
                Case FilterPromoAmountType.OnlyNormalPromoAmountType
                    ' AmountType 0 and 100 count as normal price promotions; any other value
                    ' counts as an N-price promotion.
                    Select Case dtPromotionDetail.Rows(i).Item("AmountType")
                        Case 0, 100
                            MatchTime = True
                        Case Else
                            MatchTime = False
                    End Select
                Case FilterPromoAmountType.OnlyNPromoAmountType
                    Select Case dtPromotionDetail.Rows(i).Item("AmountType")
                        Case 0, 100
                            MatchTime = False
                        Case Else
                            MatchTime = True
                    End Select
            End Select

            If MatchTime = True Then
                If IsDBNull(dtPromotionDetail.Rows(i).Item("PriceFromTime")) = False Then
                    promoTime = dtPromotionDetail.Rows(i).Item("PriceFromTime")
                    fromHour = promoTime.Hour
                    fromMinute = promoTime.Minute
                Else
                    ' A missing start time means 00:00.
                    fromHour = 0
                    fromMinute = 0
                End If

                If IsDBNull(dtPromotionDetail.Rows(i).Item("PriceToTime")) = False Then
                    promoTime = dtPromotionDetail.Rows(i).Item("PriceToTime")
                    toHour = promoTime.Hour
                    toMinute = promoTime.Minute
                Else
                    ' A missing end time means hour 24, which is greater than any hour, so the
                    ' window runs to the end of the day.
                    toHour = 24
                    toMinute = 0
                End If

                ' MatchTimeOneDay comes back True when the time lies in the after-midnight part of
                ' a window that crosses midnight.
                MatchTime = IsMatchPromotionTime(transactionDateTime, fromHour, fromMinute, toHour, toMinute, MatchTimeOneDay)
                ' Skipping the time filter forces a match, but MatchTimeOneDay keeps its computed
                ' value for the day checks.
                If skipFilterPromotionByTime = True Then MatchTime = True
            End If

            If MatchTime = True Then
                If IsDBNull(dtPromotionDetail.Rows(i).Item("WeeklyString")) Then
                    DaysChecking = ""
                Else
                    DaysChecking = Trim(dtPromotionDetail.Rows(i).Item("WeeklyString"))
                End If
                If IsDBNull(dtPromotionDetail.Rows(i).Item("MonthlyString")) Then
                    MonthChecking = ""
                Else
                    MonthChecking = Trim(dtPromotionDetail.Rows(i).Item("MonthlyString"))
                End If

                ' Only one list is checked: weekdays when only WeeklyString is set, month days
                ' when only MonthlyString is set; both set or both empty means no day restriction.
                If DaysChecking <> "" And MonthChecking = "" Then
                    If MatchTimeOneDay = True Then
                        ' Days are numbered DayOfWeek + 1, so Sunday is 1 and Wednesday is 4,
                        ' matched as ",4,". After midnight in an overnight window the previous day
                        ' counts, since the promotion started then.
                        TempStr = "," & CInt(transactionDateTime.AddDays(-1).DayOfWeek + 1) & ","
                    Else
                        TempStr = "," & CInt(transactionDateTime.DayOfWeek + 1) & ","
                    End If
                    ' Matching ",n," needs every entry in WeeklyString, including the first and
                    ' last, to have commas on both sides.
                    If InStr(DaysChecking, TempStr) > 0 Then
                        MatchTime = True
                    Else
                        MatchTime = False
                    End If
                ElseIf DaysChecking = "" And MonthChecking <> "" Then
                    If MatchTimeOneDay = True Then
                        ' Day of month is matched the same way, e.g. the 15th as ",15,", using the
                        ' previous day after midnight in an overnight window.
                        TempStr = "," & CStr(transactionDateTime.AddDays(-1).Day) & ","
                    Else
                        TempStr = "," & CStr(transactionDateTime.Day) & ","
                    End If
                    If InStr(MonthChecking, TempStr) > 0 Then
                        MatchTime = True
                    Else
                        MatchTime = False
                    End If
                Else
                    MatchTime = True
                End If
            End If

            ' Stepping i back makes Next land on the row that moved into this position after the
            ' removal.
            If MatchTime = False Then
                dtPromotionDetail.Rows.RemoveAt(i)
                i = i - 1 'ลด 1 เพื่อ Retrieve ข้อมูลใน Record เดิมอีกครั้งหลัง Remove 1 Record (การทำแบบนี้เพราะถ้า MatchTime = False ลูป Next จะ +1 ไปอีก)
            End If
        Next

        Return dtPromotionDetail
    End Function
    ''' <summary>
    ''' Compares hours first and minutes only at the boundary hours; both ends are inclusive. For
    ''' window 22:00-02:00, 23:15 matches through the evening branch, and 01:30 matches through the
    ''' after-midnight branch, which also sets timeIsInOverLap.
    ''' </summary>
    Friend Function IsMatchPromotionTime(ByVal checkCalculateTime As Date, ByVal promoHourFrom As Integer, ByVal promoMinuteFrom As Integer, ByVal promoHourTo As Integer, ByVal promoMinuteTo As Integer, ByRef timeIsInOverLap As Boolean) As Boolean
        Dim temp As Boolean
        timeIsInOverLap = False
        temp = False
        If promoHourFrom < checkCalculateTime.Hour Then
            If promoHourTo > checkCalculateTime.Hour Then
                temp = True
            ElseIf promoHourTo = checkCalculateTime.Hour Then
                If promoMinuteTo >= checkCalculateTime.Minute Then
                    temp = True
                End If
            ElseIf checkCalculateTime.Hour > promoHourTo And promoHourFrom > promoHourTo Then
                temp = True
            Else
                temp = False
            End If
        ElseIf checkCalculateTime.Hour = promoHourFrom Then
            ' At the start hour the minute must reach the start minute, e.g. 18:20 does not match
            ' a window starting 18:30.
            If checkCalculateTime.Minute >= promoMinuteFrom Then
                If promoHourTo > checkCalculateTime.Hour Then
                    temp = True
                ElseIf promoHourTo = checkCalculateTime.Hour Then
                    If promoMinuteTo >= checkCalculateTime.Minute Then
                        temp = True
                    End If
                ElseIf checkCalculateTime.Hour > promoHourTo And promoHourFrom > promoHourTo Then
                    temp = True
                Else
                    temp = False
                End If
            Else
                temp = False
            End If
        ElseIf promoHourFrom > promoHourTo And promoHourFrom > checkCalculateTime.Hour Then
            If promoHourTo > checkCalculateTime.Hour Then
                timeIsInOverLap = True
                temp = True
            ElseIf promoHourTo = checkCalculateTime.Hour Then
                If promoMinuteTo >= checkCalculateTime.Minute Then
                    temp = True
                    timeIsInOverLap = True
                End If
            Else
                temp = False
            End If
        Else
            temp = False
        End If

        Return temp
    End Function
    ''' <summary>
    ''' Removes orders whose submit time lies outside one shared promotion window. Orders with
    ''' status 5 or 7 are always kept.
    ''' </summary>
    Friend Sub RetrieveOnlyOrderMatchPromotionTime(ByVal promoFromTime As Date, ByVal promoToTime As Date, ByRef dtOrderForCalculatePromotion As DataTable)
        Dim i As Short
        Dim checkTime As Date
        Dim MatchTime, MatchTimeOneDay As Boolean
        ' A Date equal to Nothing is Date.MinValue, so an unset start or end time leaves the table
        ' unchanged.
        If promoFromTime = Nothing Or promoToTime = Nothing Then Exit Sub
        For i = 0 To dtOrderForCalculatePromotion.Rows.Count - 1
            If (i = dtOrderForCalculatePromotion.Rows.Count) Then Exit For
            Select Case dtOrderForCalculatePromotion.Rows(i).Item("OrderStatusID")
                Case 5, 7
                    Continue For
            End Select
            ' Writes Date.MinValue into the row itself, so an order without a submit time fails
            ' the check below and is kept.
            If IsDBNull(dtOrderForCalculatePromotion.Rows(i).Item("SubmitOrderDateTime")) Then dtOrderForCalculatePromotion.Rows(i).Item("SubmitOrderDateTime") = Date.MinValue
            checkTime = dtOrderForCalculatePromotion.Rows(i).Item("SubmitOrderDateTime")
            If checkTime <> Nothing Then
                MatchTime = IsMatchPromotionTime(checkTime, promoFromTime.Hour, promoFromTime.Minute, promoToTime.Hour, promoToTime.Minute, MatchTimeOneDay)
                If MatchTime = False Then
                    dtOrderForCalculatePromotion.Rows.RemoveAt(i)
                    ' Same index step-back as in FilterOnlyMatchPromotionDataTable, so the row
                    ' shifted into position i is checked next.
                    i = i - 1
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' Like RetrieveOnlyOrderMatchPromotionTime, but each row carries its own window in
    ''' PriceFromTime and PriceToTime. Null columns are set to Date.MinValue in the table.
    ''' </summary>
    Friend Sub RetrieveOnlyOrderMatchPromotionTimeForCalculateNPricePromonton(ByRef dtOrderForCalculatePromotion As DataTable)
        Dim i As Short
        Dim checkTime, promoFromTime, promoToTime As Date
        Dim MatchTime, MatchTimeOneDay As Boolean
        For i = 0 To dtOrderForCalculatePromotion.Rows.Count - 1
            If (i = dtOrderForCalculatePromotion.Rows.Count) Then Exit For
            Select Case dtOrderForCalculatePromotion.Rows(i).Item("OrderStatusID")
                Case 5, 7
                    Continue For
            End Select

            If IsDBNull(dtOrderForCalculatePromotion.Rows(i).Item("PriceFromTime")) Then dtOrderForCalculatePromotion.Rows(i).Item("PriceFromTime") = Date.MinValue
            If IsDBNull(dtOrderForCalculatePromotion.Rows(i).Item("PriceToTime")) Then dtOrderForCalculatePromotion.Rows(i).Item("PriceToTime") = Date.MinValue
            If IsDBNull(dtOrderForCalculatePromotion.Rows(i).Item("SubmitOrderDateTime")) Then dtOrderForCalculatePromotion.Rows(i).Item("SubmitOrderDateTime") = Date.MinValue
            promoFromTime = dtOrderForCalculatePromotion.Rows(i).Item("PriceFromTime")
            promoToTime = dtOrderForCalculatePromotion.Rows(i).Item("PriceToTime")
            checkTime = dtOrderForCalculatePromotion.Rows(i).Item("SubmitOrderDateTime")
            ' A row without a full window or without a submit time is kept; only rows with both
            ' whose time falls outside the window are removed.
            If Not (promoFromTime = Nothing Or promoToTime = Nothing) Then
                If checkTime <> Nothing Then
                    MatchTime = IsMatchPromotionTime(checkTime, promoFromTime.Hour, promoFromTime.Minute, promoToTime.Hour, promoToTime.Minute, MatchTimeOneDay)
                    If MatchTime = False Then
                        dtOrderForCalculatePromotion.Rows.RemoveAt(i)
                        i = i - 1
                    End If
                End If
            End If
        Next
    End Sub

End Module
