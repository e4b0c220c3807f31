' Spreads an order-level "other" discount over the order lines of one transaction and stores each
' line's share, given as a fixed amount, a percentage, or a discount already set on each product.
' Each routine first narrows the order ids when promotions are picked by hand. It then loads the
' lines through POSDiscountMySQL and works out a per-line discount that keeps the line at or above
' its minimum price. Each line is written either directly or through a batched temp table, and
' non-zero shares are batched into OrderPromotionDetailFront. The amount and percent routines are
' exclusive: each one zeroes the other's field on transDetail.TransactionDiscountDetail, and the
' each-product routine zeroes both.
Imports System.Data
Imports POSTypeClass
Imports FrontUtil
Imports POSMySQL
Imports FrontDisplayDevice
Imports FrontHardwareLib
Imports System.Text
Imports POSDBSQLFront
Imports POSManagePTTFeature
Imports pRoMiSeUtil.pRoMiSeUtil
Partial Module CalculateDiscountModule
    ''' <summary>
    ''' Shares OtherAmountDiscount out over the lines. If the discount is at least the headroom
    ''' (total price less summed positive minimums), every line is cut to its minimum. Otherwise
    ''' each line gets a share in proportion to its price above its minimum, and the last line takes
    ''' what is left. The distributed total is written back at the end, so a discount larger than
    ''' the headroom is lowered to the headroom. An empty line set leaves the discount at 0.
    ''' </summary>
    Private Sub CalculateOtherAmountDiscount(ByVal clsVariable As ClassGlobalVariable, _
                                             ByVal transDetail As Data_TransactionDetail, _
                                             ByVal transOrderID As String, _
                                             ByVal calculateOrder As Integer)

        '1. Get All Food
        '2. Minus Minimum Price 
        '3. Check Has Minimum Price 
        '4. Calculate 
        '5. Update OrderLineDetail.OtherDiscountPrice Out of Minimum Price 
        '6. Loop For update each discount and OrderPromotionDetailFront

        '**** NOTE 
        '1. Food which has variation price duration Happy Hour OR Combo Set AND Promotion Menu 
        '   เนื่องจากข้อมูล ใน Table OrderPromotionDetailFront และ OrderVariationPriceDurationDetailFront ปัจจุบันใช้ OrderPromotionDetailFront
        '2. 'TotalSaleOfEachFood                                         'store Data Total Price of Each Food  ขณะที่คิด Promotion 
        '   'TotalMinimumPriceOfEachFood                                  'store Data Minimum Price for Each Food ขณะที่คิด Promotion 
        '   โดยให้เพิ่มใน Table OrderDetail -> Field TotalPriceEachFood , MinimumPriceEachFood

        If clsUtilData.POSManualSelectPromotion = True Then 'New Change 

            ' With manual promotion selection the order id filter is replaced by the ids that
            ' apply to this price group. transOrderID is ByVal, so only this routine sees the new
            ' value. The same 6 is passed in this position by every routine in the module and in
            ' the later POSDiscountMySQL calls, so keep these in step.
            transOrderID = POSDiscountMySQL.GetOrderApplyForThisPriceGroupInSelectPromotion(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                      transDetail.TransactionID, _
                                                                                      transDetail.ComputerID, _
                                                                                      transOrderID, _
                                                                                      6, _
                                                                                      0, 0)

        End If

        ' Logs only when there is a non-zero amount to spread.
        If clsUtilData.POSSaveToLogFile = True And transDetail.TransactionDiscountDetail.OtherAmountDiscount <> 0 Then
            clsUtilData.WriteDataToLogFile("Calculate Other Amount Discount", "")

        End If
        ' Set at the call to IsWeightDiscountWithDecimalDigit; it picks four-decimal or
        ' whole-number rounding for proportional shares.
        Dim blnWeightCalculateWithDecimalDigit As Boolean
        ' Each row carries CalculatePrice, MinimumPrice and OrderID. The percent routine uses the
        ' same query, so both work on the same line set.
        Dim dt As DataTable = POSDiscountMySQL.GetProductForCalculateOtherPercentDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                          transDetail.TransactionID, _
                                                                                          transDetail.ComputerID, _
                                                                                          transOrderID)

        'Get price of each product
        'Add price of each product into Total sale price
        'Add different of minimum and price of each product if sale price still more than minimum price
        Dim decTotalSalePrice As Decimal = 0 'พลัส ราคาของแต่ละรายการสินค้า(ไม่รวม ราคาสินค้าที่มี Variation เป็น Open Price)
        ' Only positive minimums are summed. A zero or negative minimum leaves the line's whole
        ' price as headroom.
        Dim decTotalMinimumPriceOnCurrentDiscount As Decimal = 0 'พลัส ราคา MinimumPrice
        ' Holds the second figure written per line: the minimum in the full-coverage branch, but
        ' the price after discount in the proportional branch.
        Dim decTotalMinimumPrice As Decimal = 0 'ราคา MinimumPrice ของย้ำที่ กำหนดไว้ ที่อยู่ใน Table OrderDetail
        Dim i As Integer
        ' First pass only totals prices and minimums. The second pass reuses decTotalSalePrice as
        ' the per-line share.
        For i = 0 To dt.Rows.Count - 1

            decTotalSalePrice += dt.Rows(i)("CalculatePrice")


            If dt.Rows(i)("MinimumPrice") > 0 Then 'Update Data

                decTotalMinimumPriceOnCurrentDiscount += dt.Rows(i)("MinimumPrice")

            End If

        Next

        ' Headroom is the most that can be discounted without going under any minimum. Example:
        ' lines of 300 (no minimum) and 200 (minimum 100) give 500 - 100 = 400.
        Dim decOtherAmountDiscountWithoutMinimumPrice As Decimal = decTotalSalePrice - decTotalMinimumPriceOnCurrentDiscount
        '--------------------------------------------------------------------
        'Delete,Reset
        POSDiscountMySQL.DeleteOrderDetailPriceOtherDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                          transDetail.TransactionID, _
                                                          transDetail.ComputerID, _
                                                          transOrderID)

        ' Old per-line results are deleted and reset before new ones are written, so running the
        ' calculation again does not add on top of an earlier result.
        POSDiscountMySQL.ResetEachProductOtherDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                           transDetail.TransactionID, _
                                                           transDetail.ComputerID, _
                                                           transOrderID)

        ' An amount discount cancels any percent discount; the percent routine does the reverse.
        transDetail.TransactionDiscountDetail.OtherPercentDiscount = 0
        ' Decremented by each proportional share. The last line gets whatever remains, so the
        ' shares add up exactly to the discount despite rounding.
        Dim decRemainOtherAmountDiscount As Decimal = transDetail.TransactionDiscountDetail.OtherAmountDiscount
        Dim decTotalOtherAmountDiscount As Decimal = 0 'Variable for store Total

        Dim blnHasOrderUpdateDiscountPriceCalculateTemp As Boolean
        ' Decides whether proportional shares keep four decimals or are rounded to whole units;
        ' the choice is made once for the whole line set.
        blnWeightCalculateWithDecimalDigit = clsUtilData.IsWeightDiscountWithDecimalDigit(dt, transDetail.TransactionDiscountDetail.OtherAmountDiscount, decOtherAmountDiscountWithoutMinimumPrice, "CalculatePrice")

        ' Above NOROW_FORUSEORDERUPDATEDISCOUNTTABLE rows, and with the option on, line updates
        ' are batched into a temp table rather than sent one per row. Earlier temp rows for this
        ' transaction and computer are cleared first.
        If dt.Rows.Count > NOROW_FORUSEORDERUPDATEDISCOUNTTABLE And clsUtilData.POSHasOrderUpdateDiscountPriceTable = True Then
            blnHasOrderUpdateDiscountPriceCalculateTemp = True
            'Delete 
            POSDiscountMySQL.DeleteOrderUpdateDiscountPriceCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                            transDetail.TransactionID, transDetail.ComputerID, _
                                                            0, clsUtilData.POSComputerID)

        Else
            blnHasOrderUpdateDiscountPriceCalculateTemp = False

        End If

        ' Both builders collect value fragments, each ending in ", ". The trailing separator is
        ' cut off when a batch is flushed.
        Dim StrSQLForOrderUpdateDiscountPriceCalculateTemp As StringBuilder = New StringBuilder
        Dim StrSQLForOrderPromotionDetailFront As StringBuilder = New StringBuilder
        ' Counts detail rows waiting in the current batch; only non-zero shares are counted.
        Dim NoRowForNeedUpdateOrderDetail As Integer = 0

        For i = 0 To dt.Rows.Count - 1

            ' A zero headroom with a non-negative discount always takes this branch, so for such
            ' input the division below only runs with a positive headroom.
            If transDetail.TransactionDiscountDetail.OtherAmountDiscount >= decOtherAmountDiscountWithoutMinimumPrice Then


                ' A negative minimum is treated as no minimum, which matches the first pass where
                ' only positive minimums reduce the headroom.
                If dt.Rows(i)("MinimumPrice") >= 0 Then
                    ' Full coverage: the share is the line's price above its minimum. Across all
                    ' lines these shares add up to the headroom exactly.
                    decTotalSalePrice = dt.Rows(i)("CalculatePrice") - dt.Rows(i)("MinimumPrice")
                    decTotalMinimumPrice = dt.Rows(i)("MinimumPrice")
                Else
                    decTotalSalePrice = CDec(dt.Rows(i)("CalculatePrice"))
                    decTotalMinimumPrice = 0
                End If


            Else

                ' The last row absorbs the remainder. Example: 100 over three lines of 100 with
                ' whole rounding gives 33, 33, then 34.
                If i = dt.Rows.Count - 1 Then

                    decTotalSalePrice = decRemainOtherAmountDiscount

                ElseIf decRemainOtherAmountDiscount = 0 Then

                    ' Once earlier lines have used up the discount, later lines get nothing.
                    decTotalSalePrice = 0

                Else

                    If blnWeightCalculateWithDecimalDigit = True Then

                        ' The share is the order discount times this line's price above its
                        ' minimum over the headroom, rounded to four decimals. Example: discount
                        ' 100, headroom 400, line price 300 with no minimum gives 75.
                        decTotalSalePrice = CDec(Format(transDetail.TransactionDiscountDetail.OtherAmountDiscount * (CDec(dt.Rows(i)("CalculatePrice")) - Math.Max(CDec(dt.Rows(i)("MinimumPrice")), 0D)) / decOtherAmountDiscountWithoutMinimumPrice, "#.0000"))

                    Else

                        ' Same proportional share as above, rounded by the "0" pattern to a whole
                        ' number. Example: 100 × 100 / 300 = 33.33 gives 33.
                        decTotalSalePrice = CDec(Format(transDetail.TransactionDiscountDetail.OtherAmountDiscount * (CDec(dt.Rows(i)("CalculatePrice")) - Math.Max(CDec(dt.Rows(i)("MinimumPrice")), 0D)) / decOtherAmountDiscountWithoutMinimumPrice, "0"))

                    End If

                    ' Rounding up could push a share past what is left. Capping it keeps the
                    ' running total from going over the discount.
                    If decRemainOtherAmountDiscount < decTotalSalePrice Then

                        decTotalSalePrice = decRemainOtherAmountDiscount

                    End If


                    ' Only the proportional path decrements the remainder; the last-row and
                    ' exhausted cases do not need to.
                    decRemainOtherAmountDiscount -= decTotalSalePrice


                End If

                ' Here the second figure is the line's price after its share, not its minimum.
                decTotalMinimumPrice = dt.Rows(i)("CalculatePrice") - decTotalSalePrice


            End If

            ' The running total becomes the stored OtherAmountDiscount once the loop ends.
            decTotalOtherAmountDiscount += decTotalSalePrice

            'OrderLineDetail
            If blnHasOrderUpdateDiscountPriceCalculateTemp = False Then
                ' Direct path: each line's share and second figure are written immediately, keyed
                ' by OrderID.
                POSDiscountMySQL.UpdateEachProductOtherDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                             transDetail.TransactionID, _
                                             transDetail.ComputerID, _
                                             dt.Rows(i)("OrderID"), _
                                             decTotalSalePrice, decTotalMinimumPrice)

            Else

                ' Batched path: the row is queued for the temp table and only reaches the lines in
                ' the final apply step after the last row.
                StrSQLForOrderUpdateDiscountPriceCalculateTemp.Append(POSDiscountMySQL.StringForOrderUpdateDiscountPriceCalculateTemp( _
                                    transDetail.TransactionID, _
                                    transDetail.ComputerID, _
                                    dt.Rows(i)("OrderID"), clsUtilData.POSComputerID, 6, _
                                    decTotalSalePrice, decTotalMinimumPrice, _
                                    0, 0, 1) + ", ")

            End If

            'OrderPromotionDetailFront
            If decTotalSalePrice <> 0 Then


                ' Only non-zero shares are recorded. This routine passes 99 where the percent and
                ' each-product routines pass 0.
                StrSQLForOrderPromotionDetailFront.Append(POSDiscountMySQL.StringForInsertInOrderPromotionDetailFront(transDetail.TransactionID, _
                                                                 transDetail.ComputerID, dt.Rows(i)("OrderID"), _
                                                                 0, 0, 6, 99, calculateOrder, 0, 0, _
                                                                 decTotalSalePrice, decTotalMinimumPrice) + ", ")

                NoRowForNeedUpdateOrderDetail += 1

            End If


            'Mod
            If NoRowForNeedUpdateOrderDetail > NOROW_INSERTORDERPROMOTIONDISCOUNTDETAIL Or i = dt.Rows.Count - 1 Then
                ' Batches are flushed once more than NOROW_INSERTORDERPROMOTIONDISCOUNTDETAIL
                ' detail rows are waiting, or on the last row. The temp-table builder gets a
                ' fragment for every row but is flushed only at these points, so its batch size
                ' follows the detail counter.
                Dim StrSQL As String

                'OrderPromotionDetailFront
                StrSQL = StrSQLForOrderPromotionDetailFront.ToString
                If StrSQL <> "" Then

                    ' Mid drops the final ", " from the joined fragments. The guard above skips
                    ' the call when no row in the batch had a share.
                    POSDiscountMySQL.InsertGroupOfDataInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                        Mid(StrSQL, 1, Len(StrSQL) - 2))

                End If

                'OrderUpdateDiscountPriceCalculateTemp    
                If blnHasOrderUpdateDiscountPriceCalculateTemp = True Then
                    StrSQL = StrSQLForOrderUpdateDiscountPriceCalculateTemp.ToString
                    If StrSQL <> "" Then
                        ' Same trailing-separator trim for the temp-table batch.
                        POSDiscountMySQL.InsertGroupOfOrderUpdateDiscountPriceCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                                Mid(StrSQL, 1, Len(StrSQL) - 2))
                    End If

                    ' Both builders and the counter are reset after each flush so that no row is
                    ' inserted twice.
                    StrSQLForOrderUpdateDiscountPriceCalculateTemp = New StringBuilder

                End If


                StrSQLForOrderPromotionDetailFront = New StringBuilder
                NoRowForNeedUpdateOrderDetail = 0

                ' After the last batch the queued temp rows are applied to the lines and then
                ' cleared. The fifth argument is 0 here, 1 in the percent routine and 2 in the
                ' each-product routine.
                If blnHasOrderUpdateDiscountPriceCalculateTemp = True And i = dt.Rows.Count - 1 Then

                    POSDiscountMySQL.UpdateCalculatePriceAndClearDataFromOrderUpdateDiscountPriceCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                                   transDetail.TransactionID, _
                                                                                                   transDetail.ComputerID, _
                                                                                                   6, 0, clsUtilData.POSComputerID)
                End If

            End If

        Next

        ' Stores what was actually distributed. Example: discount 500 against headroom 400 is
        ' saved as 400.
        transDetail.TransactionDiscountDetail.OtherAmountDiscount = decTotalOtherAmountDiscount

        '--------------------------------------------------------------------------

    End Sub
    ''' <summary>
    ''' Works from aggregate totals instead of lines. It caps the amount discount so the total does
    ''' not fall below the summed minimum, then clears stored per-line results and the percent
    ''' discount, but writes no per-line shares. It reads Rows(0), so the query must return a row.
    ''' </summary>
    Private Sub CalculateOtherAmountDiscountOldVersion(ByVal clsVariable As ClassGlobalVariable, _
                                                       ByVal transDetail As Data_TransactionDetail, _
                                                       ByVal transOrderID As String)

        If clsUtilData.POSManualSelectPromotion = True Then 'New Change 

            transOrderID = POSDiscountMySQL.GetOrderApplyForThisPriceGroupInSelectPromotion(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                      transDetail.TransactionID, _
                                                                                      transDetail.ComputerID, _
                                                                                      transOrderID, _
                                                                                      6, _
                                                                                      0, 0)

        End If

        If clsUtilData.POSSaveToLogFile = True And transDetail.TransactionDiscountDetail.OtherAmountDiscount <> 0 Then
            clsUtilData.WriteDataToLogFile("Calculate Other Amount Discount", "")

        End If

        Dim decMinimumPrice As Decimal
        Dim decTotalPrice As Decimal
        Dim dt As DataTable = POSDiscountMySQL.GetTotalSaleAndMinimumPriceForOtherDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                           transDetail.TransactionID, _
                                                                                           transDetail.ComputerID, _
                                                                                           transOrderID)


        ' A NULL sum, as when no line matches, counts as 0.
        If Not IsDBNull(dt.Rows(0)("TotalSalePrice")) Then

            decTotalPrice = CDec(dt.Rows(0)("TotalSalePrice"))

        Else

            decTotalPrice = 0

        End If

        If Not IsDBNull(dt.Rows(0)("TotalMinimumPrice")) Then

            decMinimumPrice = CDec(dt.Rows(0)("TotalMinimumPrice"))

        Else

            decMinimumPrice = 0

        End If

        ' Raising the total to the minimum keeps the cap computed below from going negative.
        If decTotalPrice <= decMinimumPrice Then

            decTotalPrice = decMinimumPrice

        End If

        ' Caps the discount at total minus minimum. Example: total 500, minimum 100, discount 450
        ' gives 50 ≤ 100, so the discount becomes 400.
        If (decTotalPrice - transDetail.TransactionDiscountDetail.OtherAmountDiscount) <= decMinimumPrice Then 'Update OtherAmountDiscount Set To Maximum Possible 
            transDetail.TransactionDiscountDetail.OtherAmountDiscount = decTotalPrice - decMinimumPrice

        End If

        '--------------------------------------------------------------------
        'Delete,Reset
        POSDiscountMySQL.DeleteOrderDetailPriceOtherDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                          transDetail.TransactionID, _
                                                          transDetail.ComputerID, _
                                                          transOrderID)

        POSDiscountMySQL.ResetEachProductOtherDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                           transDetail.TransactionID, _
                                                           transDetail.ComputerID, _
                                                           transOrderID)

        ' An amount discount cancels any percent discount.
        transDetail.TransactionDiscountDetail.OtherPercentDiscount = 0
        '--------------------------------------------------------------------


    End Sub
    ''' <summary>
    ''' Applies OtherPercentDiscount to each line and rounds it with RoundingPrice. A line that
    ''' would fall to or below its minimum is set to the rounded minimum, and its discount becomes
    ''' the difference. Lines are written before the delete and reset calls, while the amount
    ''' routine runs those calls first; keep this order when changing either routine. The amount
    ''' discount is zeroed at the end.
    ''' </summary>
    Private Sub CalculateOtherPercentDiscount(ByVal clsVariable As ClassGlobalVariable, _
                                              ByVal transDetail As Data_TransactionDetail, _
                                              ByVal transOrderID As String, ByVal calculateOrder As Integer)
        '1. Use OtherPercentDiscount Sum(CalculatePrice - Round(CalculatePrice * OtherPercentDiscount/100))
        '2. Get Total After Percent Discount from 1 
        '3. IF Total of Calculate Price After OtherPercentDiscount =< decMinimumPrice ให้ใส่ Discount เป็น SalePrice - decMinimumPrice แค่ครั้งบรรทัดสุดท้าย
        '   ID ของ บรรทัดที่นำ decMinimumPrice - SalePrice ไปใส่ไว้ใน OrderDetailPriceOtherDiscount กับ OrderDetailPromotion ตัวสุดท้าย
        '3. Update OrderLineDetail.OtherDiscountPrice = Round(CalculatePrice * OtherPercentDiscount/100) 
        '4. Loop For update each discount and OrderDetailPromotion
        '**** NOTE 
        '1. Food which has variation price duration Happy Hour OR Combo Set AND Promotion Menu 
        '   เนื่องจากข้อมูล ใน Table OrderDetailPromotion และ OrderVariationPriceDurationDetailFront ปัจจุบันใช้ OrderDetailPromotion
        '2. 'TotalSaleOfEachFood                                        'store Data Total Price of Each Food  ขณะที่คิด Promotion 
        '   'TotalMinimumPriceOfEachFood                                  'store Data Minimum Price for Each Food ขณะที่คิด Promotion 
        '   โดยให้เพิ่มใน Table OrderDetail -> Field TotalPriceEachFood , MinimumPriceEachFood

        If clsUtilData.POSManualSelectPromotion = True Then 'New Change 

            ' Same narrowing of the order ids under manual promotion selection as in the amount
            ' routine.
            transOrderID = POSDiscountMySQL.GetOrderApplyForThisPriceGroupInSelectPromotion(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                      transDetail.TransactionID, _
                                                                                      transDetail.ComputerID, _
                                                                                      transOrderID, _
                                                                                      6, _
                                                                                      0, 0)

        End If


        If clsUtilData.POSSaveToLogFile = True And transDetail.TransactionDiscountDetail.OtherPercentDiscount <> 0 Then
            clsUtilData.WriteDataToLogFile("Start : Calculate Other Percent Discount", "")

        End If




        'OtherPercentDiscount
        Dim dt As DataTable = POSDiscountMySQL.GetProductForCalculateOtherPercentDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                      transDetail.TransactionID, _
                                                                      transDetail.ComputerID, _
                                                                      transOrderID)

        ' Same choice between direct and temp-table updates as in the amount routine, based on the
        ' same row threshold.
        Dim blnHasOrderUpdateDiscountPriceCalculateTemp As Boolean

        If dt.Rows.Count > NOROW_FORUSEORDERUPDATEDISCOUNTTABLE And clsUtilData.POSHasOrderUpdateDiscountPriceTable = True Then
            blnHasOrderUpdateDiscountPriceCalculateTemp = True
            'Delete 
            POSDiscountMySQL.DeleteOrderUpdateDiscountPriceCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                            transDetail.TransactionID, transDetail.ComputerID, _
                                                            0, clsUtilData.POSComputerID)

        Else
            blnHasOrderUpdateDiscountPriceCalculateTemp = False

        End If


        Dim StrSQLForOrderUpdateDiscountPriceCalculateTemp As StringBuilder = New StringBuilder
        Dim StrSQLForOrderPromotionDetailFront As StringBuilder = New StringBuilder
        Dim NoRowForNeedUpdateOrderDetail As Integer = 0

        Dim i As Integer
        Dim decLineDiscountPrice As Decimal
        Dim decLineCalculatePrice As Decimal
        For i = 0 To dt.Rows.Count - 1

            ' Per-line discount uses the configured round type and digit count. Example: 250 at
            ' 10% gives 25 before rounding.
            decLineDiscountPrice = RoundingPrice(dt.Rows(i)("CalculatePrice") * transDetail.TransactionDiscountDetail.OtherPercentDiscount / 100, clsUtilData.POSEachDiscountRoundType, RoundTo.BAHT, clsUtilData.POSNoDigitForRoundingDecimal)
            decLineCalculatePrice = dt.Rows(i)("CalculatePrice") - decLineDiscountPrice

            ' Floor at the minimum. Example: price 100, minimum 95, 10%: 90 ≤ 95, so the price
            ' becomes 95 and the discount 5. The floor is itself passed through RoundingPrice.
            If decLineCalculatePrice <= dt.Rows(i)("MinimumPrice") Then
                decLineCalculatePrice = RoundingPrice(dt.Rows(i)("MinimumPrice"), clsUtilData.POSEachDiscountRoundType, RoundTo.BAHT, clsUtilData.POSNoDigitForRoundingDecimal)
                decLineDiscountPrice = dt.Rows(i)("CalculatePrice") - decLineCalculatePrice

            End If

            If blnHasOrderUpdateDiscountPriceCalculateTemp = False Then
                'OrderLineDetail
                POSDiscountMySQL.UpdateOtherDiscountPercentType(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                  dt.Rows(i)("OrderID"), _
                                                                  transDetail.TransactionID, _
                                                                  transDetail.ComputerID, _
                                                                  transDetail.TransactionDiscountDetail.OtherPercentDiscount, _
                                                                  decLineDiscountPrice, decLineCalculatePrice)
            Else

                ' The percent rides along in the temp row so the final apply step has it too.
                StrSQLForOrderUpdateDiscountPriceCalculateTemp.Append(POSDiscountMySQL.StringForOrderUpdateDiscountPriceCalculateTemp( _
                                    transDetail.TransactionID, _
                                    transDetail.ComputerID, _
                                    dt.Rows(i)("OrderID"), clsUtilData.POSComputerID, 6, _
                                    decLineDiscountPrice, decLineCalculatePrice, _
                                    transDetail.TransactionDiscountDetail.OtherPercentDiscount, 0, 1) + ", ")

            End If
            'OrderPromotionDetailFront

            If decLineDiscountPrice <> 0 Then


                ' Unlike the amount routine, the percent is recorded with each non-zero line
                ' discount.
                StrSQLForOrderPromotionDetailFront.Append(POSDiscountMySQL.StringForInsertInOrderPromotionDetailFront(transDetail.TransactionID, _
                                                                 transDetail.ComputerID, dt.Rows(i)("OrderID"), _
                                                                 0, 0, 6, 0, calculateOrder, 0, _
                                                                 transDetail.TransactionDiscountDetail.OtherPercentDiscount, _
                                                                 decLineDiscountPrice, decLineCalculatePrice) + ", ")

                NoRowForNeedUpdateOrderDetail += 1

            End If

            'Mod

            If NoRowForNeedUpdateOrderDetail > NOROW_INSERTORDERPROMOTIONDISCOUNTDETAIL Or i = dt.Rows.Count - 1 Then
                ' Same flush rules and trailing-separator trim as the amount routine.
                Dim StrSQL As String

                'OrderPromotionDetailFront
                StrSQL = StrSQLForOrderPromotionDetailFront.ToString
                If StrSQL <> "" Then

                    POSDiscountMySQL.InsertGroupOfDataInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                        Mid(StrSQL, 1, Len(StrSQL) - 2))

                End If

                'OrderUpdateDiscountPriceCalculateTemp    
                If blnHasOrderUpdateDiscountPriceCalculateTemp = True Then
                    StrSQL = StrSQLForOrderUpdateDiscountPriceCalculateTemp.ToString
                    If StrSQL <> "" Then
                        POSDiscountMySQL.InsertGroupOfOrderUpdateDiscountPriceCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                                Mid(StrSQL, 1, Len(StrSQL) - 2))
                    End If

                    StrSQLForOrderUpdateDiscountPriceCalculateTemp = New StringBuilder

                End If


                StrSQLForOrderPromotionDetailFront = New StringBuilder
                NoRowForNeedUpdateOrderDetail = 0

                If blnHasOrderUpdateDiscountPriceCalculateTemp = True And i = dt.Rows.Count - 1 Then

                    ' Final apply with 1 in the position where the amount routine passes 0.
                    POSDiscountMySQL.UpdateCalculatePriceAndClearDataFromOrderUpdateDiscountPriceCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                                   transDetail.TransactionID, _
                                                                                                   transDetail.ComputerID, _
                                                                                                   6, 1, clsUtilData.POSComputerID)
                End If

            End If

        Next


        ' These calls run after the per-line writes here, not before them as in the amount
        ' routine.
        POSDiscountMySQL.DeleteOrderDetailPriceOtherDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, _
                    transDetail.TransactionID, _
                    transDetail.ComputerID, _
                    transOrderID)

        POSDiscountMySQL.ResetEachProductOtherDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                           transDetail.TransactionID, _
                                                           transDetail.ComputerID, _
                                                           transOrderID)

        ' A percent discount cancels any amount discount.
        transDetail.TransactionDiscountDetail.OtherAmountDiscount = 0

        If clsUtilData.POSSaveToLogFile = True Then
            clsUtilData.WriteDataToLogFile("Fnish : Calculate Percent Discount ", "")
        End If


    End Sub
    ''' <summary>
    ''' Uses a discount already set on each product (EachProductOtherDiscount), keyed by
    ''' OrderDetailID. It caps each line at FoodMinimumPrice and writes every line directly or
    ''' through the temp table. Non-zero discounts are recorded with the row's
    ''' EachProductDiscountPercent, and both order-level discount fields are cleared at the end.
    ''' </summary>
    Private Sub CalculateOtherEachProductDiscount(ByVal clsVariable As ClassGlobalVariable, _
                                                  ByVal transDetail As Data_TransactionDetail, _
                                                  ByVal transOrderID As String, ByVal calculateOrder As Integer)

        If clsUtilData.POSManualSelectPromotion = True Then 'New Change 

            transOrderID = POSDiscountMySQL.GetOrderApplyForThisPriceGroupInSelectPromotion(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                      transDetail.TransactionID, _
                                                                                      transDetail.ComputerID, _
                                                                                      transOrderID, _
                                                                                      6, _
                                                                                      0, 0)

        End If

        ' Unlike the other routines, this logs whenever logging is on, whatever the discount
        ' values.
        If clsUtilData.POSSaveToLogFile = True Then
            clsUtilData.WriteDataToLogFile("Calculate Each Product Other Discount", "")

        End If


        Dim decEachProductDiscountPrice As Decimal
        Dim decEachProductCalculatePrice As Decimal

        Dim dt As DataTable = POSDiscountMySQL.GetEachProductOtherDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                     transDetail.TransactionID, _
                                                                     transDetail.ComputerID, _
                                                                     transOrderID)
        Dim blnHasOrderUpdateDiscountPriceCalculateTemp As Boolean

        If dt.Rows.Count > NOROW_FORUSEORDERUPDATEDISCOUNTTABLE And clsUtilData.POSHasOrderUpdateDiscountPriceTable = True Then
            blnHasOrderUpdateDiscountPriceCalculateTemp = True
            'Delete 
            POSDiscountMySQL.DeleteOrderUpdateDiscountPriceCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                            transDetail.TransactionID, transDetail.ComputerID, _
                                                            0, clsUtilData.POSComputerID)

        Else
            blnHasOrderUpdateDiscountPriceCalculateTemp = False

        End If


        Dim StrSQLForOrderUpdateDiscountPriceCalculateTemp As StringBuilder = New StringBuilder
        Dim StrSQLForOrderPromotionDetailFront As StringBuilder = New StringBuilder
        Dim NoRowForNeedUpdateOrderDetail As Integer = 0
        Dim i As Integer

        For i = 0 To dt.Rows.Count - 1

            ' Each row already carries its own discount; no order-wide share is worked out here.
            decEachProductDiscountPrice = CDec(dt.Rows(i)("EachProductOtherDiscount"))
            decEachProductCalculatePrice = dt.Rows(i)("CalculatePrice") - decEachProductDiscountPrice
            'NOTE : FoodMinimumPrice เก็บ MinimumPrice ของ Food แทน อยาก ให้เป็น 0
            If decEachProductCalculatePrice <= dt.Rows(i)("FoodMinimumPrice") Then

                ' Example: price 80, discount 30, minimum 60. 50 ≤ 60, so the price becomes the
                ' rounded minimum 60 and the discount 20.
                decEachProductCalculatePrice = RoundingPrice(dt.Rows(i)("FoodMinimumPrice"), clsUtilData.POSEachDiscountRoundType, RoundTo.BAHT, clsUtilData.POSNoDigitForRoundingDecimal)
                decEachProductDiscountPrice = dt.Rows(i)("CalculatePrice") - decEachProductCalculatePrice

                'InOtherDiscountTemp
                POSDiscountMySQL.UpdateEachProductOtherDiscountInOtherDiscountTemp(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                  transDetail.TransactionID, _
                                                                                  transDetail.ComputerID, _
                                                                                  dt.Rows(i)("OrderDetailID"), _
                                                                                  decEachProductDiscountPrice)

            End If

            If blnHasOrderUpdateDiscountPriceCalculateTemp = False Then
                'OrderLineDetail
                POSDiscountMySQL.UpdateEachProductOtherDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                     transDetail.TransactionID, _
                                                                     transDetail.ComputerID, _
                                                                     dt.Rows(i)("OrderDetailID"), _
                                                                     decEachProductDiscountPrice, decEachProductCalculatePrice)
            Else
                ' Batched path queues the same two figures for the temp-table apply step.
                StrSQLForOrderUpdateDiscountPriceCalculateTemp.Append(POSDiscountMySQL.StringForOrderUpdateDiscountPriceCalculateTemp( _
                                                                transDetail.TransactionID, _
                                                                transDetail.ComputerID, _
                                                                dt.Rows(i)("OrderDetailID"), clsUtilData.POSComputerID, 6, _
                                                                decEachProductDiscountPrice, decEachProductCalculatePrice, _
                                                                0, 0, 1) + ", ")
            End If

            If decEachProductDiscountPrice <> 0 Then

                StrSQLForOrderPromotionDetailFront.Append(POSDiscountMySQL.StringForInsertInOrderPromotionDetailFront(transDetail.TransactionID, _
                                                                transDetail.ComputerID, dt.Rows(i)("OrderDetailID"), _
                                                                0, 0, 6, 0, calculateOrder, 0, _
                                                                dt.Rows(i)("EachProductDiscountPercent"), _
                                                                decEachProductDiscountPrice, decEachProductCalculatePrice) + ", ")

                NoRowForNeedUpdateOrderDetail += 1

            End If


            ' Same flush rules as the other routines: when the batch is over size or on the last
            ' row.
            If NoRowForNeedUpdateOrderDetail > NOROW_INSERTORDERPROMOTIONDISCOUNTDETAIL Or i = dt.Rows.Count - 1 Then
                Dim StrSQL As String

                'OrderPromotionDetailFront
                StrSQL = StrSQLForOrderPromotionDetailFront.ToString
                If StrSQL <> "" Then

                    POSDiscountMySQL.InsertGroupOfDataInOrderPromotionDetailFront(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                        Mid(StrSQL, 1, Len(StrSQL) - 2))

                End If

                'OrderUpdateDiscountPriceCalculateTemp    
                If blnHasOrderUpdateDiscountPriceCalculateTemp = True Then
                    StrSQL = StrSQLForOrderUpdateDiscountPriceCalculateTemp.ToString
                    If StrSQL <> "" Then
                        POSDiscountMySQL.InsertGroupOfOrderUpdateDiscountPriceCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                                Mid(StrSQL, 1, Len(StrSQL) - 2))
                    End If

                    StrSQLForOrderUpdateDiscountPriceCalculateTemp = New StringBuilder
                End If

                StrSQLForOrderPromotionDetailFront = New StringBuilder
                NoRowForNeedUpdateOrderDetail = 0

                If blnHasOrderUpdateDiscountPriceCalculateTemp = True And i = dt.Rows.Count - 1 Then
                    ' Final apply with 2 in the position where the amount and percent routines
                    ' pass 0 and 1.
                    POSDiscountMySQL.UpdateCalculatePriceAndClearDataFromOrderUpdateDiscountPriceCalculateTemp(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                                                                   transDetail.TransactionID, _
                                                                                                   transDetail.ComputerID, _
                                                                                                   6, 2, clsUtilData.POSComputerID)

                End If

            End If


        Next

        ' Per-product discounts replace both order-level discounts, so both are zeroed.
        transDetail.TransactionDiscountDetail.OtherPercentDiscount = 0
        transDetail.TransactionDiscountDetail.OtherAmountDiscount = 0

    End Sub
End Module
