' Keeps the other-income charges of a sale transaction in step in two places: the in-memory
' OtherIncomeList of a Data_TransactionDetail and the other-income detail rows in the database.
' RefreshOtherIncomeList reloads the list from the database. Unless the transaction status is 2 or
' 11, it then reapplies default incomes from the POSOtherIncomeSetting table and drops
' payment-type incomes, and finally recalculates and saves the summary.
' AddOrUpdateOtherIncomeIntoDB prices one setting row, works out its VAT, and inserts or updates
' its detail row inside a serializable MySQL transaction; both the default recheck and the
' manual-list path go through it. After the list changes, totals are rebuilt with
' CalculateOtherIncomeSummary. CalculateOtherIncomePrice rounds the summed VAT and pushes rounding
' differences into the last entry and the transaction's exclude-VAT figures.
Imports POSDBSQLFront
Imports POSDBSQLFront.POSManageTransaction
Imports POSDBSQLFront.POSUtilSQL
Imports POSTypeClass
Imports pRoMiSeUtil
Imports pRoMiSeUtil.pRoMiSeUtil
Imports POSMySQL
Imports MySql.Data.MySqlClient
Imports FrontUtil
Imports FrontUtil.clsUtilData
Imports FrontDisplayDevice
Imports POSAuthorizeAndMessageModule
Imports pRoMiSeProgramProperty

Friend Module OtherIncomeModule

    ''' <summary>
    ''' Brings default incomes into line with the current price. For each default setting matching
    ''' the sale mode, a missing income is added unless the base reaches NotCalculateWhenOverPrice.
    ''' An existing one is removed when the base reaches that threshold, or rebuilt at the new price
    ''' for percent settings. Incomes tied to a payment type are removed. Deletions are batched into
    ''' one database call at the end.
    ''' </summary>
    Private Sub RecheckDefaultOtherIncomeAndRemoveOtherIncomeForPayment(ByVal clsVariable As ClassGlobalVariable, ByRef transDetail As Data_TransactionDetail)
        Dim aryOtherIncomeCodeHasCalculate(-1) As Integer
        Dim noOtherIncomeCodeForRemove As String = ""

        ' Both bases are taken once before the loop, so incomes added in this pass do not move the
        ' base for later settings. Example: grand total 1070, other income 50 plus VAT 3.5 gives
        ' 1016.5; also subtracting a service charge of 100 gives 916.5.
        Dim calculateSummaryPrice As Decimal = GetSummaryPriceForAddOtherIncome(transDetail, False)
        Dim calculateSummaryPriceNotIncludeServiceCharge As Decimal = GetSummaryPriceForAddOtherIncome(transDetail, True)
        Dim addEditIncomeIndex As Integer
        Dim indexOtherInOtherIncomeList As Integer
        Dim curOtherIncome As Data_OtherIncome
        Dim haveOtherIncome As Boolean
        Dim haveSetting As Boolean
        Dim calculateWithPrice As Decimal
        Dim canCalculateDefaultOtherIncome As Boolean
        Dim newIncomeID As Integer
        Dim i As Integer
        ' Add New Other Income
        For addEditIncomeIndex = 0 To POSOtherIncomeSetting.Rows.Count - 1
            ' Only default settings not bound to a payment type are added or rechecked here.
            ' Manual settings (IsDefaultIncome 0, ForPayTypeID 0) fall through both branches and
            ' are left alone.
            If POSOtherIncomeSetting.Rows(addEditIncomeIndex)("IsDefaultIncome") = 1 And _
                POSOtherIncomeSetting.Rows(addEditIncomeIndex)("ForPayTypeID") = 0 Then
                ' A SaleMode of 0 applies to every sale mode; any other value must equal the
                ' transaction's sale mode, or the setting is skipped.
                Select Case POSOtherIncomeSetting.Rows(addEditIncomeIndex)("SaleMode")
                    Case transDetail.SaleMode, 0
                    Case Else
                        Continue For
                End Select
                haveOtherIncome = False
                indexOtherInOtherIncomeList = -1
                If POSOtherIncomeSetting.Rows(addEditIncomeIndex)("CalculateIncludeServiceCharge") = 1 Then
                    calculateWithPrice = calculateSummaryPrice
                Else
                    calculateWithPrice = calculateSummaryPriceNotIncludeServiceCharge
                End If
                ' Finds the first income of the same type. Despite the variable name, what is kept
                ' is its IncomeID, which later drives removal.
                For Each curOtherIncome In transDetail.OtherIncomeList
                    If curOtherIncome.IncomeTypeID = POSOtherIncomeSetting.Rows(addEditIncomeIndex)("IncomeTypeID") Then
                        haveOtherIncome = True
                        indexOtherInOtherIncomeList = curOtherIncome.IncomeID
                        Exit For
                    End If
                Next
                If haveOtherIncome = False Then
                    canCalculateDefaultOtherIncome = True
                    ' A threshold of 0 disables the check. Example: threshold 1000 and base 1016.5
                    ' gives 1016.5 >= 1000, so the income is not added.
                    If POSOtherIncomeSetting.Rows(addEditIncomeIndex)("NotCalculateWhenOverPrice") <> 0 AndAlso _
                        calculateWithPrice >= POSOtherIncomeSetting.Rows(addEditIncomeIndex)("NotCalculateWhenOverPrice") Then
                        canCalculateDefaultOtherIncome = False
                    End If
                    If canCalculateDefaultOtherIncome Then
                        newIncomeID = Data_OtherIncome.GetNewIncomeID(transDetail.OtherIncomeList)
                        i = -1
                        ' Amount 1 and price 0 make the price come from the setting row itself. i
                        ' is reset because it is passed by reference and receives the list
                        ' position.
                        AddOrUpdateOtherIncomeIntoDB(clsVariable, transDetail, _
                            POSOtherIncomeSetting.Rows(addEditIncomeIndex), False, newIncomeID, 1, 0, i, transDetail.OtherIncomeList)
                    End If
                Else
                    haveSetting = True
                    If POSOtherIncomeSetting.Rows(addEditIncomeIndex)("NotCalculateWhenOverPrice") <> 0 AndAlso _
                        calculateWithPrice >= POSOtherIncomeSetting.Rows(addEditIncomeIndex)("NotCalculateWhenOverPrice") Then
                        ' The IncomeID is queued twice: in the array, for removal from the
                        ' in-memory list, and in the comma-separated string, for the single
                        ' database delete.
                        ReDim Preserve aryOtherIncomeCodeHasCalculate(aryOtherIncomeCodeHasCalculate.Length)
                        aryOtherIncomeCodeHasCalculate(aryOtherIncomeCodeHasCalculate.Length - 1) = indexOtherInOtherIncomeList
                        noOtherIncomeCodeForRemove &= indexOtherInOtherIncomeList & ", "
                        haveSetting = False
                    End If
                    ' Only percent-based incomes are rebuilt, because their price depends on the
                    ' current base. With removeExistIncome True, AddOrUpdateOtherIncomeIntoDB
                    ' deletes the old row and inserts a new one with the same IncomeID.
                    ' Amount-based incomes that already exist stay as they are.
                    If haveSetting And POSOtherIncomeSetting.Rows(addEditIncomeIndex)("AmountOrPercent") = 1 Then
                        AddOrUpdateOtherIncomeIntoDB(clsVariable, transDetail, _
                            POSOtherIncomeSetting.Rows(addEditIncomeIndex), True, -1, 1, 0, i, transDetail.OtherIncomeList)
                    End If
                End If
            ElseIf POSOtherIncomeSetting.Rows(addEditIncomeIndex)("ForPayTypeID") <> 0 Then
                ' Any income whose setting is bound to a payment type is queued for removal; per
                ' setting, only the first entry of that type is found.
                For Each curOtherIncome In transDetail.OtherIncomeList
                    If curOtherIncome.IncomeTypeID = POSOtherIncomeSetting.Rows(addEditIncomeIndex)("IncomeTypeID") Then
                        ReDim Preserve aryOtherIncomeCodeHasCalculate(aryOtherIncomeCodeHasCalculate.Length)
                        aryOtherIncomeCodeHasCalculate(aryOtherIncomeCodeHasCalculate.Length - 1) = curOtherIncome.IncomeID
                        noOtherIncomeCodeForRemove &= curOtherIncome.IncomeID & ", "
                        Exit For
                    End If
                Next
            End If
        Next

        ' Remove Other Income
        If noOtherIncomeCodeForRemove <> "" Then
            ' The trailing ", " is cut off, so "3, 5, " becomes "3, 5" for the delete.
            OtherIncomeSQL.DeleteOtherIncomeDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, _
                transDetail.ComputerID, Mid(noOtherIncomeCodeForRemove, 1, Len(noOtherIncomeCodeForRemove) - 2))

            ' Removes each queued IncomeID from the list at its first match. The inner loop exits
            ' right after RemoveAt, so shifting indexes do not matter.
            For addEditIncomeIndex = 0 To aryOtherIncomeCodeHasCalculate.Length - 1
                For indexOtherInOtherIncomeList = 0 To transDetail.OtherIncomeList.Count - 1
                    If transDetail.OtherIncomeList(indexOtherInOtherIncomeList).IncomeID = aryOtherIncomeCodeHasCalculate(addEditIncomeIndex) Then
                        transDetail.OtherIncomeList.RemoveAt(indexOtherInOtherIncomeList)
                        Exit For
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds OtherIncomeList from the transaction's database rows, then rechecks defaults and
    ''' resaves the summary. The list is cleared first, so entries present only in memory are
    ''' dropped.
    ''' </summary>
    Friend Sub RefreshOtherIncomeList(ByVal clsVariable As ClassGlobalVariable, ByRef transDetail As Data_TransactionDetail)
        Dim dtOtherIncome As DataTable
        Dim i As Integer
        Dim otherIncomeAmount As Decimal
        Dim isManualIncome As Boolean
        Dim otherIncomeVoidTime As Date
        dtOtherIncome = POSDBSQLFront.POSManageTransaction.ListOtherIncomeDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, True)
        transDetail.OtherIncomeList.Clear()
        For i = 0 To dtOtherIncome.Rows.Count - 1
            ' Null text columns are replaced with empty strings in the fetched table before they
            ' reach NewOtherIncome.
            If IsDBNull(dtOtherIncome.Rows(i)("IncomeCode")) Then
                dtOtherIncome.Rows(i)("IncomeCode") = ""
            End If
            If IsDBNull(dtOtherIncome.Rows(i)("IncomeName")) Then
                dtOtherIncome.Rows(i)("IncomeName") = ""
            End If
            If IsDBNull(dtOtherIncome.Rows(i)("DisplayName")) Then
                dtOtherIncome.Rows(i)("DisplayName") = ""
            End If
            If IsDBNull(dtOtherIncome.Rows(i)("IncomeNote")) Then
                dtOtherIncome.Rows(i)("IncomeNote") = ""
            End If
            ' Entries not marked default are flagged as manual; AddOrUpdateOtherIncomeListIntoDB
            ' uses that flag to decide which entries to replace.
            If dtOtherIncome.Rows(i)("IsDefaultIncome") = 1 Then
                isManualIncome = False
            Else
                isManualIncome = True
            End If
            If IsDBNull(dtOtherIncome.Rows(i)("VoidDateTime")) Then
                otherIncomeVoidTime = Nothing
            Else
                otherIncomeVoidTime = dtOtherIncome.Rows(i)("VoidDateTime")
            End If
            ' If IncomeAmount can't be converted, for example when it is null, the amount falls
            ' back to 1.
            Try
                otherIncomeAmount = dtOtherIncome.Rows(i)("IncomeAmount")
            Catch ex As Exception
                otherIncomeAmount = 1
            End Try
            transDetail.OtherIncomeList.Add(Data_OtherIncome.NewOtherIncome(dtOtherIncome.Rows(i)("IncomeDetailID"), dtOtherIncome.Rows(i)("IncomeTypeID"), dtOtherIncome.Rows(i)("IncomeCode"), _
                dtOtherIncome.Rows(i)("IncomeName"), dtOtherIncome.Rows(i)("DisplayName"), otherIncomeAmount, dtOtherIncome.Rows(i)("Income"), dtOtherIncome.Rows(i)("IncomeVAT"), _
                dtOtherIncome.Rows(i)("VATType"), dtOtherIncome.Rows(i)("IncomeNote"), dtOtherIncome.Rows(i)("IncomePercent"), isManualIncome, _
                0, dtOtherIncome.Rows(i)("IncomeStatus"), dtOtherIncome.Rows(i)("VoidStaffID"), otherIncomeVoidTime))
        Next
        ' For status 2 or 11 the list is taken as stored, with no default incomes added or
        ' removed; the summary is still recalculated and saved.
        Select Case transDetail.TransactionStatus
            Case 2, 11
            Case Else
                RecheckDefaultOtherIncomeAndRemoveOtherIncomeForPayment(clsVariable, transDetail)
        End Select
        CalculateOtherIncomeAndSaveToDB(clsVariable, transDetail)
    End Sub

    ''' <summary>
    ''' Order matters: the summary call is given transDetail.TransactionSummary and runs first. Its
    ''' other-income total and VAT are then written to the transaction.
    ''' </summary>
    Private Sub CalculateOtherIncomeAndSaveToDB(ByVal clsVariable As ClassGlobalVariable, _
                           ByRef transDetail As Data_TransactionDetail)
        ' Recalculate total other income summary
        CalculateOtherIncomeSummary(clsVariable, transDetail.TransactionID, _
            transDetail.ComputerID, transDetail.OtherIncomeList, True, False, transDetail.TransactionSummary)
        ' Save Other Income to DB
        POSTransactionSummaryMySQL.SaveTransactionOtherIncome(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, transDetail.ComputerID, _
            transDetail.TransactionSummary.fOtherIncomeSummary, transDetail.TransactionSummary.fOtherIncomeSummaryVAT)
    End Sub

    ''' <summary>
    ''' Returns the base for default-income pricing: the grand total minus the current other income
    ''' and its VAT, and optionally minus the service charge. No return type is declared, so callers
    ''' get the Decimal as Object and convert it on assignment.
    ''' </summary>
    Friend Function GetSummaryPriceForAddOtherIncome(ByVal transDetail As Data_TransactionDetail, ByVal isNotIncludeServiceCharge As Boolean)
        Dim calculateSummaryPrice As Decimal

        calculateSummaryPrice = transDetail.TransactionSummary.fGrandTotalPrice - _
            (transDetail.TransactionSummary.fOtherIncomeSummary + transDetail.TransactionSummary.fOtherIncomeSummaryVAT)
        If isNotIncludeServiceCharge Then
            calculateSummaryPrice -= transDetail.TransactionSummary.ServiceCharge.fServiceChargePrice
        End If
        Return calculateSummaryPrice
    End Function

    ''' <summary>
    ''' Sums the price and VAT of every entry whose status is not 3 or 4 into the ByRef outputs. It
    ''' then rounds the VAT sum with the shop's VAT rounding settings and reconciles rounding
    ''' differences, so stored rows and the transaction's VAT agree.
    ''' </summary>
    Friend Sub CalculateOtherIncomePrice(ByVal clsVariable As ClassGlobalVariable, ByVal transID As Integer, _
                                    ByVal transComID As Integer, ByVal otherIncomeList As List(Of Data_OtherIncome), _
                                    ByRef otherIncomePrice As Decimal, ByRef otherIncomeVAT As Decimal, ByRef transSummary As Data_TransactionSummary)
        Dim oldOtherIncomeVAT As Decimal
        Dim curOtherIncome As Data_OtherIncome
        otherIncomePrice = 0
        otherIncomeVAT = 0
        For Each curOtherIncome In otherIncomeList
            Select Case curOtherIncome.IncomeStatus
                Case 3, 4
                Case Else
                    otherIncomePrice += curOtherIncome.IncomePrice
                    otherIncomeVAT += curOtherIncome.IncomeVAT
            End Select
        Next
        oldOtherIncomeVAT = otherIncomeVAT
        ' Example: entry VATs 0.333 and 0.333 sum to 0.666. If rounding to two digits gives 0.67,
        ' oldOtherIncomeVAT ends as the difference 0.004 used below.
        otherIncomeVAT = Format(RoundingPrice(otherIncomeVAT, FrontUtil.clsUtilData.POSVATRoundType, RoundTo.None, FrontUtil.clsUtilData.POSNoDigitForRoundingDecimal), GetDecimalPositionString(FrontUtil.clsUtilData.POSNoDecimalDigitForCalculateVAT))
        oldOtherIncomeVAT = otherIncomeVAT - oldOtherIncomeVAT

        ' Auto recorrect
        If oldOtherIncomeVAT <> 0 And otherIncomeList.Count <> 0 Then
            curOtherIncome = otherIncomeList(otherIncomeList.Count - 1)
            curOtherIncome.IncomeVAT += oldOtherIncomeVAT
            OtherIncomeSQL.UpdateIncomePriceAndVATInOtherIncomeDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID, _
                curOtherIncome.IncomeID, curOtherIncome.IncomePrice, curOtherIncome.IncomeVAT)
        End If

        ' Runs only when there is a VAT rounding type, some other-income VAT and some exclude-VAT
        ' product VAT. VAT is recomputed once on the combined base, meaning the sale price for
        ' exclude-VAT calculation plus the other-income price. Any gap from the separately rounded
        ' parts is then taken off the product exclude-VAT figure and the sale total.
        If FrontUtil.clsUtilData.POSVATRoundType <> 0 And otherIncomeVAT <> 0 And transSummary.TransactionProductVAT.fPriceExcludeVAT <> 0 Then
            Dim totalTransactionVAT As Decimal
            Dim correctValue As Decimal
            Dim newVATByCorrectTotalVAT As Decimal
            totalTransactionVAT = POSOrderMySQL.GetSalePriceForCalculateExclueVAT(clsVariable.POSDBUtil, clsVariable.POSConn, transID, transComID) + otherIncomePrice
            newVATByCorrectTotalVAT = Format(RoundingPrice(totalTransactionVAT * FrontUtil.clsUtilData.POSShopVAT / 100, FrontUtil.clsUtilData.POSVATRoundType, RoundTo.None, FrontUtil.clsUtilData.POSNoDigitForRoundingDecimal), GetDecimalPositionString(FrontUtil.clsUtilData.POSNoDecimalDigitForCalculateVAT))
            ' Example at 7%: a combined base of 105 gives 7.35. With product VAT 7.01 and
            ' other-income VAT 0.35, correctValue is 0.01, so product VAT becomes 7.00 and the
            ' sale total drops by 0.01.
            correctValue = (transSummary.TransactionProductVAT.fPriceExcludeVAT + otherIncomeVAT) - newVATByCorrectTotalVAT
            If correctValue <> 0 Then
                transSummary.TransactionProductVAT.fPriceExcludeVAT -= correctValue
                transSummary.fTotalSalePrice -= correctValue
                ' The grand total is rerounded from the corrected sale total with the transaction
                ' rounding type before the exclude-VAT figures are saved.
                transSummary.fGrandTotalPrice = RoundingPrice(transSummary.fTotalSalePrice, FrontUtil.clsUtilData.POSTotalTransactionRoundType, RoundTo.None, FrontUtil.clsUtilData.POSNoDigitForRoundingDecimal)
                POSTransactionSummaryMySQL.SaveTransactionExcludeVATAndServiceCharge(clsVariable.POSDBUtil, clsVariable.POSConn, FrontUtil.clsUtilData.dtOrderTransactionField, _
                    transID, transComID, transSummary.TransactionProductVAT.fPriceExcludeVAT, _
                    transSummary.ServiceCharge.fServiceChargeWithoutVAT, transSummary.ServiceCharge.fServiceChargeExcludeVAT, _
                    transSummary.fOtherIncomeSummary, transSummary.fOtherIncomeSummaryVAT, transSummary.fExemptVAT)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Prices one setting row and works out its VAT. It then merges the result into an existing
    ''' entry of the same type, replaces that entry, or inserts a new one. The database change is
    ''' written in one serializable transaction and mirrored in otherIncomeList. Returns False on a
    ''' cancelled price prompt or a database error; otherIncomeAmount and indexInList are changed
    ''' for the caller.
    ''' </summary>
    Friend Function AddOrUpdateOtherIncomeIntoDB(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, _
                                                 ByVal rOtherIncome As DataRow, ByVal removeExistIncome As Boolean, ByVal newOtherID As Integer, _
                                                 ByRef otherIncomeAmount As Decimal, ByVal otherIncomeAmountPrice As Decimal, _
                                                ByRef indexInList As Integer, ByRef otherIncomeList As List(Of Data_OtherIncome)) As Boolean
        indexInList = -1
        Dim otherIncomePrice As Decimal = CDec(rOtherIncome("IncomeAmount"))
        Dim otherIncomePercent As Decimal
        ' In percent mode IncomeAmount holds the percent. Example: base 1000, 10 percent, amount 1
        ' gives a price of 100.
        If rOtherIncome("AmountOrPercent") = 1 Then
            ' add max 100 %
            If otherIncomePrice > 100 Then
                otherIncomePrice = 100
            End If
            otherIncomePercent = otherIncomePrice
            Dim defaultIncomeSummaryPrice As Decimal
            If rOtherIncome("CalculateIncludeServiceCharge") = 1 Then
                defaultIncomeSummaryPrice = GetSummaryPriceForAddOtherIncome(transDetail, False)
            Else
                defaultIncomeSummaryPrice = GetSummaryPriceForAddOtherIncome(transDetail, True)
            End If
            ' Get product price exclude VAT to calculate other income for case exclude VAT
            If FrontUtil.clsUtilData.POSShopProperty("DisplayReceiptVATableType") = 2 Then
                defaultIncomeSummaryPrice = pRoMiSeUtil.pRoMiSeUtil.CalculateProductPriceExcludeVATWithDecimalPosition(defaultIncomeSummaryPrice, FrontUtil.clsUtilData.POSShopVAT, FrontUtil.clsUtilData.POSNoDecimalDigitForCalculateVAT)
            End If
            otherIncomePrice = defaultIncomeSummaryPrice * otherIncomePercent / 100 * otherIncomeAmount
        Else
            otherIncomePercent = 0
            '-30000 (-30,000 ) after add new item for refund in No-Need
            If otherIncomePrice < 0 And rOtherIncome("IsDefaultIncome") = 0 Then
                If otherIncomeAmountPrice = 0 Then
                    Dim frm As New frmInsertProductPrice(clsVariable, frmInsertProductPrice.DisplayInsertFor.ForProductPrice, rOtherIncome("DisplayName"), 0)
                    frm.ShowDialog()
                    otherIncomePrice = frm.ProductPrice
                    'Check the cancel button to return the form customer / Serial / Add
                    If otherIncomePrice = -1 Then
                        Return False
                    End If
                Else
                    otherIncomePrice = otherIncomeAmountPrice
                End If
            Else
                ' Fixed amount: quantity times setting price, for example 2 times 50 gives 100.
                otherIncomePrice = otherIncomeAmount * otherIncomePrice
            End If
        End If
        ' Calculate other VAT income
        Dim otherIncomeVAT As Decimal
        ' Recalculate otherIncomeVAT when rounding
        Select Case rOtherIncome("VATType")
            ' VAT type 2 adds VAT on top: 100 at 7% gives VAT 7 and the price stays 100. Type 1
            ' treats the price as VAT-inclusive and splits the VAT out, lowering the price. Type
            ' 0, or any other value, leaves VAT at 0.
            Case 2
                otherIncomeVAT = otherIncomePrice * FrontUtil.clsUtilData.POSShopVAT / 100
            Case 1
                otherIncomeVAT = CalculateVATForRoundingDigit(otherIncomePrice, FrontUtil.clsUtilData.POSShopVAT)
                otherIncomePrice -= otherIncomeVAT
            Case 0
                otherIncomeVAT = 0
        End Select

        ' Add Other Income too much if exists
        Dim isExistsIncome As Boolean = False
        Dim haveMoreIncome As Boolean = False
        ' Looks for the first entry with the same IncomeTypeID. Without removeExistIncome the
        ' quantities merge, and the caller's otherIncomeAmount grows by the existing amount. With
        ' it, the old entry's IncomeID replaces newOtherID, so the reinserted row keeps its ID.
        For i As Integer = 0 To otherIncomeList.Count - 1
            Dim curIncome As Data_OtherIncome = otherIncomeList(i)
            If curIncome.IncomeTypeID = rOtherIncome("IncomeTypeID") Then
                indexInList = i
                If removeExistIncome = False Then
                    otherIncomeAmount += curIncome.IncomeAmount
                    haveMoreIncome = True
                    Exit For
                Else
                    newOtherID = curIncome.IncomeID
                    isExistsIncome = True
                    haveMoreIncome = False
                    Exit For
                End If
            End If
        Next
        ' The server time is read before the transaction starts and is passed to the update and
        ' insert calls.
        Dim voidDateTimeStr As String = FormatDateTimeForMySQL(GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))
        Dim incomeTrans As MySqlTransaction = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
        Dim newIncome As Boolean
        Try
            If isExistsIncome Then
                ' Replacement deletes the old row and its list entry, then takes the insert branch
                ' because haveMoreIncome is False.
                OtherIncomeSQL.DeleteOtherIncomeDetail(clsVariable.POSDBUtil, clsVariable.POSConn, incomeTrans, transDetail.TransactionID, transDetail.ComputerID, newOtherID)
                otherIncomeList.RemoveAt(indexInList)
            End If
            If haveMoreIncome Then

                ' Merging adds only the newly computed price and VAT to the entry, while
                ' IncomeAmount is set to the combined quantity.
                Dim curIncome As Data_OtherIncome = otherIncomeList(indexInList)
                curIncome.IncomePrice += otherIncomePrice
                curIncome.IncomeVAT += otherIncomeVAT
                curIncome.IncomeAmount = otherIncomeAmount
                OtherIncomeSQL.UpdateIncomePriceInOtherIncomeDetail(clsVariable.POSDBUtil, clsVariable.POSConn, incomeTrans, FrontUtil.clsUtilData.dtOtherIncomeField, _
                    transDetail.TransactionID, transDetail.ComputerID, curIncome.IncomeID, curIncome.IncomeAmount, curIncome.IncomePrice, curIncome.IncomeVAT, "", 1, voidDateTimeStr)
            Else
                OtherIncomeSQL.InsertOtherIncomeDetail(clsVariable.POSDBUtil, clsVariable.POSConn, incomeTrans, FrontUtil.clsUtilData.dtOtherIncomeField, transDetail.TransactionID, _
                    transDetail.ComputerID, newOtherID, rOtherIncome("IncomeTypeID"), otherIncomeAmount, _
                    otherIncomePrice, otherIncomeVAT, rOtherIncome("VATType"), otherIncomePercent, "", 1, voidDateTimeStr)
                ' Null text columns are set to empty strings on the setting row itself, so the
                ' change stays in the table that row belongs to.
                If IsDBNull(rOtherIncome("IncomeCode")) Then
                    rOtherIncome("IncomeCode") = ""
                End If
                If IsDBNull(rOtherIncome("IncomeName")) Then
                    rOtherIncome("IncomeName") = ""
                End If
                If IsDBNull(rOtherIncome("DisplayName")) Then
                    rOtherIncome("DisplayName") = ""
                End If
                If rOtherIncome("IsDefaultIncome") = 0 Then
                    newIncome = True
                Else
                    newIncome = False
                End If
                otherIncomeList.Add(Data_OtherIncome.NewOtherIncome(newOtherID, rOtherIncome("IncomeTypeID"), rOtherIncome("IncomeCode"), rOtherIncome("IncomeName"), rOtherIncome("DisplayName"), otherIncomeAmount, otherIncomePrice, _
                                otherIncomeVAT, rOtherIncome("VATType"), "", otherIncomePercent, _
                                newIncome, 0, 1, 0, Nothing))
                ' After an insert indexInList is -1; after a merge it keeps the merged entry's
                ' position.
                indexInList = -1
            End If

            ' On any exception the transaction is rolled back and the error is shown before
            ' returning False.
            incomeTrans.Commit()
        Catch ex As Exception
            incomeTrans.Rollback()
            POSFrontAuthorizeAndMessage.MessageDialog(ex.ToString, "Error When Add/ Update Other Income", MessageBoxIcon.Error)
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Lets the user edit manual incomes in a dialog. Only when the dialog reports a change is the
    ''' list replaced by the dialog's list, the summary recalculated and saved, and hasUpdateData
    ''' set True.
    ''' </summary>
    Friend Sub AddEditManualOtherIncome(ByVal clsVariable As ClassGlobalVariable, _
                                        ByVal transDetail As Data_TransactionDetail, ByRef hasUpdateData As Boolean)
        Dim frm As New frmAddManualOtherIncome(clsVariable, transDetail)
        hasUpdateData = False
        frm.ShowDialog()
        If frm.HasChangeOtherIncomeData = False Then
            Exit Sub
        End If
        transDetail.OtherIncomeList = frm.AddOtherIncomeList
        CalculateOtherIncomeAndSaveToDB(clsVariable, transDetail)
        hasUpdateData = True
    End Sub

    ''' <summary>
    ''' Saves the entries that exist only in memory, marked by IncomeID -1, in one serializable
    ''' transaction. The summary is recalculated only if at least one entry was inserted, and the
    ''' transaction's summary totals are not saved here.
    ''' </summary>
    Friend Sub AddOtherIncomeForPayment(ByVal clsVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail)
        Dim hasInsertNewOtherIncome As Boolean = False
        Dim startTime As String
        Dim incomeTrans As MySqlTransaction
        Dim newOtherIncomeID As Integer
        Dim curIncome As Data_OtherIncome
        startTime = FormatDateTimeForMySQL(GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))
        incomeTrans = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
        Try
            For Each curIncome In transDetail.OtherIncomeList
                If curIncome.IncomeID = -1 Then
                    ' Each new ID is written back to its entry before the next iteration, so it is
                    ' part of the list given to the next GetNewIncomeID call.
                    newOtherIncomeID = Data_OtherIncome.GetNewIncomeID(transDetail.OtherIncomeList)
                    OtherIncomeSQL.InsertOtherIncomeDetail(clsVariable.POSDBUtil, clsVariable.POSConn, incomeTrans, FrontUtil.clsUtilData.dtOtherIncomeField, transDetail.TransactionID, _
                                                       transDetail.ComputerID, newOtherIncomeID, curIncome.IncomeTypeID, _
                                                       curIncome.IncomeAmount, curIncome.IncomePrice, _
                                                       curIncome.IncomeVAT, curIncome.VATType, _
                                                       curIncome.IncomePercent, curIncome.IncomeNote, 1, startTime)
                    curIncome.IncomeID = newOtherIncomeID
                    hasInsertNewOtherIncome = True
                End If
            Next
            incomeTrans.Commit()
        Catch ex As Exception
            ' A failure rolls back every insert of this call, shows the error and skips the
            ' summary.
            incomeTrans.Rollback()
            POSFrontAuthorizeAndMessage.MessageDialog(ex.ToString, "Error When Add/ Update Other Income", MessageBoxIcon.Error)
            Exit Sub
        End Try
        If hasInsertNewOtherIncome Then
            CalculateOtherIncomeSummary(clsVariable, transDetail.TransactionID, _
                    transDetail.ComputerID, transDetail.OtherIncomeList, True, False, transDetail.TransactionSummary)
        End If
    End Sub

    ''' <summary>
    ''' Replaces all manual incomes with addEditIncomeList. Existing manual entries are removed from
    ''' the list and deleted in one call. Each requested type found among the manual settings is
    ''' then added through AddOrUpdateOtherIncomeIntoDB. resultText holds the exception text on
    ''' error and is empty otherwise.
    ''' </summary>
    Friend Function AddOrUpdateOtherIncomeListIntoDB(ByVal clsVariable As ClassGlobalVariable, ByRef transDetail As Data_TransactionDetail, ByVal addEditIncomeList As List(Of Data_AddEditOtherIncome), ByRef resultText As String) As Boolean
        Dim dtManualIncome As DataTable = GetManualOtherIncomeDataTable(transDetail)
        Dim addEditIncomeIndex As Integer
        Dim matchRow() As DataRow
        Dim curAddEditIncome As Data_AddEditOtherIncome
        Dim newOtherID As Integer
        Dim indexOfAddedData As Integer
        Dim curOtherIncomeData As Data_OtherIncome
        ' tmpOtherIncomeList refers to the same list object as transDetail.OtherIncomeList, so
        ' removals and additions here change the transaction's list.
        Dim tmpOtherIncomeList As List(Of Data_OtherIncome) = transDetail.OtherIncomeList
        Dim noOtherIncomeCodeForRemove As String = ""
        For addEditIncomeIndex = 0 To tmpOtherIncomeList.Count - 1
            ' The For bound was fixed at the start. Removing an entry and stepping the index back
            ' keeps the loop on the next entry, and this check ends it once the shrunken list is
            ' used up.
            If addEditIncomeIndex = tmpOtherIncomeList.Count Then
                Exit For
            End If
            curOtherIncomeData = tmpOtherIncomeList(addEditIncomeIndex)
            If curOtherIncomeData.IsManualIncome Then
                noOtherIncomeCodeForRemove &= curOtherIncomeData.IncomeID & ", "
                tmpOtherIncomeList.RemoveAt(addEditIncomeIndex)
                addEditIncomeIndex -= 1
            End If
        Next
        If noOtherIncomeCodeForRemove <> "" Then
            OtherIncomeSQL.DeleteOtherIncomeDetail(clsVariable.POSDBUtil, clsVariable.POSConn, transDetail.TransactionID, _
                transDetail.ComputerID, Mid(noOtherIncomeCodeForRemove, 1, Len(noOtherIncomeCodeForRemove) - 2))
        End If

        ' The starting ID is the larger of the two results and grows by one for each request
        ' handled.
        newOtherID = Data_OtherIncome.GetNewIncomeID(transDetail.OtherIncomeList)
        indexOfAddedData = Data_OtherIncome.GetNewIncomeID(tmpOtherIncomeList)
        If indexOfAddedData < newOtherID Then
            indexOfAddedData = newOtherID
        End If
        Dim indexInList As Integer = -1
        For addEditIncomeIndex = 0 To addEditIncomeList.Count - 1
            Try
                curAddEditIncome = addEditIncomeList(addEditIncomeIndex)
                ' Types missing from the manual settings (wrong sale mode, default or
                ' payment-bound) are skipped without an error.
                matchRow = dtManualIncome.Select("IncomeTypeID = " & curAddEditIncome.IncomeTypeID)
                If matchRow.Length > 0 Then
                    ' A quantity of 0 is treated as 1 before pricing.
                    If curAddEditIncome.IncomeAmount = 0 Then
                        curAddEditIncome.IncomeAmount = 1
                    End If

                    ' removeExistIncome is False, so a type repeated in the request merges into
                    ' the entry added earlier, though the ID still advances. A False result means
                    ' a cancelled prompt or an error already shown, so resultText stays empty.
                    If AddOrUpdateOtherIncomeIntoDB(clsVariable, transDetail, matchRow(0), False, indexOfAddedData, _
                                                    curAddEditIncome.IncomeAmount, curAddEditIncome.IncomePrice, _
                                                    indexInList, tmpOtherIncomeList) = False Then
                        resultText = ""
                        Return False
                    End If
                    indexOfAddedData += 1
                End If

            Catch ex As Exception
                resultText = ex.ToString
                Return False
            End Try
        Next
        ' The incomes were added to tmpOtherIncomeList, which is transDetail.OtherIncomeList itself.
        CalculateOtherIncomeSummary(clsVariable, transDetail.TransactionID, transDetail.ComputerID, transDetail.OtherIncomeList, True, False, transDetail.TransactionSummary)
        resultText = ""
        Return True
    End Function

    ''' <summary>
    ''' Returns a copy of the settings table holding only manual rows (IsDefaultIncome 0,
    ''' ForPayTypeID 0) whose SaleMode is 0 or the transaction's. Removals happen on the copy, so
    ''' POSOtherIncomeSetting is not changed.
    ''' </summary>
    Friend Function GetManualOtherIncomeDataTable(ByVal transDetail As Data_TransactionDetail) As DataTable
        Dim manualOtherIncomeDT As DataTable = POSOtherIncomeSetting.Copy
        Dim rowIndex As Integer
        For rowIndex = 0 To manualOtherIncomeDT.Rows.Count - 1
            ' Same fixed-bound guard as in AddOrUpdateOtherIncomeListIntoDB: rows are removed in
            ' place and the index is stepped back.
            If rowIndex = manualOtherIncomeDT.Rows.Count Then
                Exit For
            End If
            If manualOtherIncomeDT.Rows(rowIndex)("IsDefaultIncome") = 0 And manualOtherIncomeDT.Rows(rowIndex)("ForPayTypeID") = 0 Then
                Select Case manualOtherIncomeDT.Rows(rowIndex)("SaleMode")
                    Case 0, transDetail.SaleMode
                    Case Else
                        manualOtherIncomeDT.Rows.RemoveAt(rowIndex)
                        rowIndex -= 1
                End Select
            Else
                manualOtherIncomeDT.Rows.RemoveAt(rowIndex)
                rowIndex -= 1
            End If
        Next
        Return manualOtherIncomeDT
    End Function

End Module
