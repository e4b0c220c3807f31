' Lets the user choose which already-printed order lines of a transaction to send to print again.
' On load, the form fetches the printed order lines. It can drop lines whose printers are all
' checker printers, then fills the printed list and table. The user moves entries between two
' list/table pairs with the button cells, by double-click, or with the move-all buttons. Each move
' keeps a list and its table in the same order, because table row indexes are used directly as
' list indexes. OK joins the chosen order IDs, works out the reprinting staff's details and calls
' the job-order reprint; on failure the form stays open.
Imports FrontUtil
Imports POSTypeClass
Imports pRoMiSeProgramProperty
Imports clsAdjustFormAndControl

Friend Class frmReprintOrder

    Private Const FORM_WIDTH As Integer = 954
    Private Const FORM_HEIGHT As Integer = 658

    ''' <summary>
    ''' Column indexes in the printed table, in the same order InsertOrderDataIntoTableListview adds
    ''' cells for it: number, name, amount, then the move button.
    ''' </summary>
    Private Const POSITION_FROM_ORDERNO As Integer = 0
    Private Const POSITION_FROM_PRODUCTNAME As Integer = 1
    Private Const POSITION_FROM_AMOUNT As Integer = 2
    Private Const POSITION_FROM_MOVEBUTTON As Integer = 3

    ''' <summary>
    ''' Column indexes in the reprint table, where the move button comes first and the other columns
    ''' shift right by one.
    ''' </summary>
    Private Const POSITION_TO_MOVEBUTTON As Integer = 0
    Private Const POSITION_TO_ORDERNO As Integer = 1
    Private Const POSITION_TO_PRODUCTNAME As Integer = 2
    Private Const POSITION_TO_AMOUNT As Integer = 3

    ''' <summary>
    ''' Backing list for xptPrintedOrderDetail; item i always describes table row i, so adds and
    ''' removals must be done on both together.
    ''' </summary>
    Private Dim printedOrderList As List(Of ReprintOrder_Data)
    ''' <summary>
    ''' Backing list for xptReprintOrderDetail, kept index-aligned with that table the same way.
    ''' </summary>
    Private Dim reprintOrderList As List(Of ReprintOrder_Data)

    ''' <summary>
    ''' Held from the constructor and passed on unchanged to the reprint call and to the child forms
    ''' opened from this one.
    ''' </summary>
    Private _transDetail As Data_TransactionDetail
    Private _reprintStaffID As Integer
    Private _reprintReason As String

    Private clsVariable As ClassGlobalVariable

#Region "Constructor"
    Public Sub New(ByVal clsGlobal As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, ByVal reprintStaffID As Integer, ByVal reprintReason As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        clsVariable = clsGlobal
        SetControlPropertyInForm()

        ' Scales the 954 x 658 design size to the current screen, then scales the child controls
        ' to match.
        Me.Size = AdjustForm.AdjustSizeByScreenResolution(New Size(FORM_WIDTH, FORM_HEIGHT))

        AdjustForm.AdjustControlByScreenResolution(Me)

        _transDetail = transDetail
        _reprintStaffID = reprintStaffID
        _reprintReason = reprintReason


        ' The summary-price button shows if either program property 44 or 59 equals 1; both
        ' default to 0 when unset, which keeps the button hidden.
        Dim bModify As Boolean = False
        'Check toShow if have setting
        If ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 44, 0) = 1 Then
            bModify = True
        End If

        If ProgramPropertyFunction.GetProgramPropertyValue(clsUtilData.POSProgramPropertyList, 59, 0) = 1 Then
            bModify = True
        End If

        xcmdReprintJobOrderSummaryPrice.Visible = bModify

        If (clsUtilData.POSCurrentInterface = POSTypeClass.ShopType.FastFood) And clsUtilData.POSShopProperty("FastFoodAddCustomerDetailForNewTransaction") <> 0 Then
            xcmdReprintCloseTransactionOrder.Visible = True
        Else
            xcmdReprintCloseTransactionOrder.Visible = False
        End If

        xcmdReprintCloseTransactionOrder.Visible = False

    End Sub
#End Region

#Region "Procedure"
    ''' <summary>
    ''' Appends one row to either table, adding cells in that table's column order. A product set
    ''' type of 16 gets " **" in front of its name, so "Soup" shows as " **Soup".
    ''' </summary>
    Private Sub InsertOrderDataIntoTableListview(ByVal isInsertIntoPrintedOrderListView As Boolean, ByVal productName As String, ByVal amount As Decimal, ByVal productSetType As Integer)
        Dim row As New XPTable.Models.Row()
        Dim strProductName As String
        Select Case productSetType
            Case 16
                strProductName = " **" & productName

            Case Else
                strProductName = productName

        End Select


        ' The row is added to the table before its cells, so Rows.Count already includes it and
        ' numbering is 1-based: with two rows present the new row shows "3.".
        If isInsertIntoPrintedOrderListView Then
            Me.xptPrintedOrderDetail.TableModel.Rows.Add(row)
            row.Cells.Add(New XPTable.Models.Cell(Me.xptPrintedOrderDetail.TableModel.Rows.Count & "."))
            row.Cells.Add(New XPTable.Models.Cell(strProductName))
            row.Cells.Add(New XPTable.Models.Cell(Format(amount, clsUtilData.StringFormat_Amount)))
            row.Cells.Add(New XPTable.Models.Cell(POSLanguageFunction.GetLanguageText(9, 17, "พิมพ์ซ้ำ")))
        Else
            Me.xptReprintOrderDetail.TableModel.Rows.Add(row)
            row.Cells.Add(New XPTable.Models.Cell(POSLanguageFunction.GetLanguageText(9, 18, "ไม่พิมพ์")))
            row.Cells.Add(New XPTable.Models.Cell(Me.xptReprintOrderDetail.TableModel.Rows.Count & "."))
            row.Cells.Add(New XPTable.Models.Cell(strProductName))
            row.Cells.Add(New XPTable.Models.Cell(Format(amount, clsUtilData.StringFormat_Amount)))
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds both lists from scratch and fills only the printed side; the reprint side starts
    ''' empty.
    ''' </summary>
    Private Sub InitialOrderInTableListviewAndList()
        Dim bShowCookToprintOrder As Boolean
        Dim bShowOrder As Boolean

        printedOrderList = New List(Of ReprintOrder_Data)
        reprintOrderList = New List(Of ReprintOrder_Data)

        ' Loads the printed order lines for this transaction and computer; product names are then
        ' switched for the sale mode, and seat and order group numbers are set on the same table.
        Dim dt As DataTable = POSOrderMySQL.GetPrintedOrder(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TransactionID, _transDetail.ComputerID, "", clsUtilData.GetCurrentLangIDForProductName(), True, clsUtilData.dtOrderDetailField)

        'Purpose: Change name between normal name and take away name
        pRoMiSeUtil.pRoMiSeUtil.SetProductNameBySaleMode(dt, "ProductName", "PrefixTextPrinting")


        SetSeatAndOrderGroupNoForOrderDataTable(clsVariable, _transDetail.TransactionID, _transDetail.ComputerID, dt)

        ' Checker filtering is allowed only for HasCheckerSystem values 1 and 2; 3 and any other
        ' value turn it off.
        Select Case clsUtilData.POSShopProperty("HasCheckerSystem")
            Case 1, 2
                bShowCookToprintOrder = True
            Case 3
                bShowCookToprintOrder = False
            Case Else 'if not have checker
                bShowCookToprintOrder = False
        End Select

        Dim intCount_checkerPrinter As Integer
        Dim i, c As Integer
        Dim dtChecker As DataTable
        Dim bComplete As Boolean
        Dim myPrinter() As String
        Dim drChecker() As DataRow
        Dim strPrinterID As String
        Dim rpOrder As ReprintOrder_Data
        Dim strProductName As String
        ' Lines are filtered out only when NotPrintOrderWhenCreateOrderProcess is 1 and the
        ' checker setting above allows it.
        If (clsUtilData.POSShopProperty("NotPrintOrderWhenCreateOrderProcess") = 1) And (bShowCookToprintOrder = True) Then
            'Enable เลือกซ้อนว่าจะไม่แสดงรายการอาหารหรือเครื่องดื่มก่อนพิมพ์ใบสั่งอาหารให้กับ Chef หรือ Bar
            dtChecker = POSOrderMySQL.GetCheckerPrinterIDForShop(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSShopID)

            If dtChecker.Rows.Count = 0 Then
                'Don't have checker printer
            Else
                ' Removing row i and stepping i back re-examines the row that shifted into i. The
                ' For limit was fixed at the start, so the guard stops the loop once rows have
                ' been removed. Example: with 3 rows and row 0 removed, i returns to 0 with 2 rows
                ' left, and the guard exits when i reaches 2.
                For i = 0 To dt.Rows.Count - 1
                    If i >= dt.Rows.Count Then Exit For

                    strPrinterID = dt.Rows(i).Item("PrinterID")
                    ' PrinterID holds comma-separated IDs. For "3,5", the row is removed only when
                    ' both 3 and 5 appear in the checker printer table; one missing ID keeps it.
                    myPrinter = Split(strPrinterID, ",")

                    bComplete = True
                    For intCount_checkerPrinter = 0 To myPrinter.Length - 1

                        drChecker = dtChecker.Select("PrinterID = " & myPrinter(intCount_checkerPrinter))

                        If drChecker.Length = 0 Then
                            bComplete = False
                            Exit For
                        End If
                    Next

                    If bComplete = True Then
                        dt.Rows.RemoveAt(i)
                        i = i - 1
                    End If
                Next i
            End If
        End If

        ' Each remaining row goes into printedOrderList and the printed table in the same order,
        ' which sets up the index alignment the move methods depend on.
        For i = 0 To dt.Rows.Count - 1
            strProductName = GetDisplayProductNameFromOrderDataTable(clsVariable, dt.Rows(i))
            rpOrder = ReprintOrder_Data.NewReprinteOrder(strProductName, _
                                                        CDec(dt.Rows(i).Item("Amount")), _
                                                        CInt(dt.Rows(i).Item("OrderDetailID")), _
                                                        CInt(dt.Rows(i).Item("ProductSetType")))
            printedOrderList.Add(rpOrder)
            InsertOrderDataIntoTableListview(True, rpOrder.ProductName, rpOrder.Amount, rpOrder.ProductSetType)

        Next
    End Sub
    ''' <summary>
    ''' Setting i back after each RemoveAt always takes item 0 again, so the whole list moves in its
    ''' original order. The guard ends the loop once the list has shrunk below the fixed limit.
    ''' </summary>
    Private Sub cmdReprintAllOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdReprintAllOrder.Click
        For i As Int16 = 0 To printedOrderList.Count - 1
            If i >= printedOrderList.Count Then Exit For
            Dim rpOrder As ReprintOrder_Data = printedOrderList(i)
            InsertOrderDataIntoTableListview(False, rpOrder.ProductName, rpOrder.Amount, rpOrder.ProductSetType)
            printedOrderList.RemoveAt(i)
            reprintOrderList.Add(rpOrder)
            i = i - 1
        Next
        ' Rows were only appended on the reprint side during the loop, so the printed table is
        ' cleared in one step at the end.
        xptPrintedOrderDetail.TableModel.Rows.Clear()

    End Sub

    ''' <summary>
    ''' Column 3 is the move button of the printed table (POSITION_FROM_MOVEBUTTON); clicks in other
    ''' columns do nothing.
    ''' </summary>
    Private Sub xptMoveOrderFrom_CellButtonClicked(ByVal sender As Object, ByVal e As XPTable.Events.CellButtonEventArgs) Handles xptPrintedOrderDetail.CellButtonClicked
        Select Case e.Column
            Case 3
                MovePrintedOrderToReprintList(e.Cell.Row.Index)
        End Select
    End Sub

    ''' <summary>
    ''' Takes the entry at the same index from both the printed table and its list, keeping them
    ''' aligned. Only the source table is renumbered, because rows below the removed one move up;
    ''' the appended destination row already got the next number.
    ''' </summary>
    Private Sub MovePrintedOrderToReprintList(ByVal moveFromIndex As Integer)
        Dim printOrderToList As ReprintOrder_Data = printedOrderList(moveFromIndex)
        InsertOrderDataIntoTableListview(False, printOrderToList.ProductName, printOrderToList.Amount, printOrderToList.ProductSetType)
        xptPrintedOrderDetail.TableModel.Rows.RemoveAt(moveFromIndex)
        printedOrderList.RemoveAt(moveFromIndex)
        reprintOrderList.Add(printOrderToList)
        ResetNumberInTableListview(True)
    End Sub

    Private Sub xptMoveOrderTo_CellButtonClicked(ByVal sender As Object, ByVal e As XPTable.Events.CellButtonEventArgs) Handles xptReprintOrderDetail.CellButtonClicked
        Select Case e.Column
            Case 0
                MoveReprintOrderToPrintedList(e.Cell.Row.Index)
        End Select
    End Sub

    ''' <summary>
    ''' Mirror of MovePrintedOrderToReprintList. The index comes from a reprint-table row and is
    ''' used directly on reprintOrderList.
    ''' </summary>
    Private Sub MoveReprintOrderToPrintedList(ByVal moveToIndex As Integer)
        Dim printOrderToList As ReprintOrder_Data = reprintOrderList(moveToIndex)
        InsertOrderDataIntoTableListview(True, printOrderToList.ProductName, printOrderToList.Amount, printOrderToList.ProductSetType)
        xptReprintOrderDetail.TableModel.Rows.RemoveAt(moveToIndex)
        reprintOrderList.RemoveAt(moveToIndex)
        printedOrderList.Add(printOrderToList)
        ResetNumberInTableListview(False)
    End Sub

    ''' <summary>
    ''' Rewrites each order number as index + 1 followed by "."; the number sits in column 0 of the
    ''' printed table and column 1 of the reprint table.
    ''' </summary>
    Private Sub ResetNumberInTableListview(ByVal isInsertIntoPrintedOrderListView As Boolean)
        Dim tabl As XPTable.Models.Table
        If isInsertIntoPrintedOrderListView Then
            tabl = xptPrintedOrderDetail
        Else
            tabl = xptReprintOrderDetail
        End If
        Dim index As Integer
        For index = 0 To tabl.TableModel.Rows.Count - 1
            If isInsertIntoPrintedOrderListView Then
                tabl.TableModel.Rows(index).Cells(POSITION_FROM_ORDERNO).Text = index + 1 & "."
            Else
                tabl.TableModel.Rows(index).Cells(POSITION_TO_ORDERNO).Text = index + 1 & "."
            End If
        Next
    End Sub

    ''' <summary>
    ''' Mirror of cmdReprintAllOrder_Click: moves every reprint entry back to the printed side in
    ''' order, then clears the reprint table.
    ''' </summary>
    Private Sub cmdMoveOrderAllBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdMoveOrderAllBack.Click
        For i As Int16 = 0 To reprintOrderList.Count - 1
            If i >= reprintOrderList.Count Then Exit For
            Dim rpOrder As ReprintOrder_Data = reprintOrderList(i)
            InsertOrderDataIntoTableListview(True, rpOrder.ProductName, rpOrder.Amount, rpOrder.ProductSetType)
            reprintOrderList.RemoveAt(i)
            printedOrderList.Add(rpOrder)
            i = i - 1
        Next
        xptReprintOrderDetail.TableModel.Rows.Clear()

    End Sub

    ''' <summary>
    ''' With no selection nothing happens; otherwise only the first selected row is moved.
    ''' </summary>
    Private Sub xptPrintedOrderDetail_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles xptPrintedOrderDetail.DoubleClick
        If xptPrintedOrderDetail.SelectedItems.Count() = 0 Then Exit Sub

        MovePrintedOrderToReprintList(xptPrintedOrderDetail.SelectedItems(0).Index)
    End Sub

    Private Sub xptMoveOrderTo_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles xptReprintOrderDetail.DoubleClick
        If xptReprintOrderDetail.SelectedItems.Count() = 0 Then Exit Sub

        MoveReprintOrderToPrintedList(xptReprintOrderDetail.SelectedItems(0).Index)
    End Sub

    Private Sub xcmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' An empty reprint list closes the form without printing anything.
    ''' </summary>
    Private Sub xcmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdOk.Click
        Dim strOrderID As String
        Dim dt As DataTable
        Dim rpOrder As ReprintOrder_Data
        Dim strReprintOrderID As String
        Dim strPrintJobOrderMessage As String
        If reprintOrderList.Count = 0 Then
            Me.Close()
            Exit Sub
        End If

        ' Builds a comma-separated ID string, then Mid removes the trailing ", ". Example: IDs 12
        ' and 15 give "12, 15, " (length 8), cut to its first 6 characters, "12, 15".
        strReprintOrderID = ""
        For Each rpOrder In Me.reprintOrderList
            strReprintOrderID = strReprintOrderID & rpOrder.OrderID & ", "
        Next
        strReprintOrderID = Mid(strReprintOrderID, 1, Len(strReprintOrderID) - 2)

        Dim strReprintStaffCode As String
        Dim strReprintStaffFirstName As String
        Dim strReprintStaffLastName As String

        ' If the reprinting staff is the logged-in staff, session data is used with no query.
        ' Otherwise the staff record is looked up, and if none is found the logged-in staff's
        ' details are used instead.
        If clsUtilData.POSStaffData.iStaffID = _reprintStaffID Then
            strReprintStaffCode = clsUtilData.POSStaffData.szStaffCode
            strReprintStaffFirstName = clsUtilData.POSStaffData.szStaffFirstName
            strReprintStaffLastName = clsUtilData.POSStaffData.szStaffLastName
        Else
            dt = POSDBSQLFront.POSMemberStaff.GetStaffDetail(clsVariable.POSDBUtil, clsVariable.POSConn, _reprintStaffID)
            If dt.Rows.Count = 0 Then
                strReprintStaffCode = clsUtilData.POSStaffData.szStaffCode
                strReprintStaffFirstName = clsUtilData.POSStaffData.szStaffFirstName
                strReprintStaffLastName = clsUtilData.POSStaffData.szStaffLastName
            Else
                strReprintStaffCode = dt.Rows(0).Item("StaffCode")
                strReprintStaffFirstName = dt.Rows(0).Item("StaffFirstName")
                strReprintStaffLastName = dt.Rows(0).Item("StaffLastName")
            End If
        End If

        'Re-Print job order
        Dim strTableName As String
        ' A TableID of 0 means no table, so an empty table name is passed.
        If _transDetail.TableID <> 0 Then
            strTableName = POSDBSQLFront.POSManageTransaction.GetTableName(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TableID)
        Else
            strTableName = ""
        End If

        Dim strErrorMessage As String
        strErrorMessage = ""
        ' If the reprint fails, its error message is shown and the method returns, leaving the
        ' form open with both lists unchanged so the user can try again or cancel.
        If Not clsVariable.clsPrintJobOrder.RePrintJobOrderFromFront( _
                                        _transDetail.TransactionID, _
                                        _transDetail.ComputerID, _
                                        strReprintOrderID, _
                                        _transDetail.SaleMode, _
                                        _transDetail.TableID, _
                                        strTableName, _
                                        _transDetail.NoCustomer, _
                                        _transDetail.CustomerDetail.szCustomerFullName, _
                                        False, _
                                        _reprintStaffID, strReprintStaffCode, strReprintStaffFirstName, strReprintStaffLastName, _
                                        _transDetail.SaleDate, FrontUtil.clsUtilData.POSComputerID, 14, "", _reprintReason, _transDetail.IsSplitTransaction, True, strErrorMessage) Then

            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(strErrorMessage, "", MessageBoxIcon.Exclamation)
            Return
        End If

        Me.Close()
    End Sub

    ''' <summary>
    ''' The lists are filled at load rather than in the constructor, so the query runs only when the
    ''' form is shown; every list-based handler relies on this having run first.
    ''' </summary>
    Private Sub frmReprintOrder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitialOrderInTableListviewAndList()
    End Sub

    ''' <summary>
    ''' Sets control texts first, then fonts, and is called from the constructor before any
    ''' resizing.
    ''' </summary>
    Private Sub SetControlPropertyInForm()
        SetTextInControl()
        SetFontInControl()
    End Sub
    Private Sub SetFontInControl()

    End Sub
    ''' <summary>
    ''' Each label comes from language group 9 by key, and the quoted text is used when no
    ''' translation is found.
    ''' </summary>
    Private Sub SetTextInControl()
        Const iLangID As Integer = 9
        'Form text
        lbHeader.Text = POSLanguageFunction.GetLanguageText(iLangID, 1, "พิมพ์รายการซ้ำ")
        xcmdOk.Text = POSLanguageFunction.GetLanguageText(iLangID, 2, "OK")
        xcmdCancel.Text = POSLanguageFunction.GetLanguageText(iLangID, 3, "Cancel")
        xcmdMoveOrderAllBack.Text = POSLanguageFunction.GetLanguageText(iLangID, 4, "Move all")
        xcmdReprintAllOrder.Text = POSLanguageFunction.GetLanguageText(iLangID, 5, "Reprint all")

        txtColMoveFromOrderName.Text = POSLanguageFunction.GetLanguageText(iLangID, 6, "รายการ")
        txtColMoveFromOrderAmount.Text = POSLanguageFunction.GetLanguageText(iLangID, 7, "จำนวน")
        cmdColMoveOrderFrom.Text = POSLanguageFunction.GetLanguageText(iLangID, 8, "พิมพ์ซ้ำ")
        cmdColMoveOrderTo.Text = POSLanguageFunction.GetLanguageText(iLangID, 9, "ไม่พิมพ์")
        txtColMoveToOrderName.Text = POSLanguageFunction.GetLanguageText(iLangID, 10, "รายการ")
        txtColMoveToOrderAmount.Text = POSLanguageFunction.GetLanguageText(iLangID, 11, "จำนวน")

        lblPrintedOrder.Text = POSLanguageFunction.GetLanguageText(iLangID, 12, "รายการที่พิมพ์แล้ว")
        lblReprintOrder.Text = POSLanguageFunction.GetLanguageText(iLangID, 13, "รายการที่ต้องการพิมพ์ใหม่")
        xcmdReprintJobOrderSummaryPrice.Text = POSLanguageFunction.GetLanguageText(iLangID, 14, "พิมพ์ใบสรุปรายการซ้ำ")

        xcmdReprintCloseTransactionOrder.Text = POSLanguageFunction.GetLanguageText(iLangID, 15, "พิมพ์รายการที่เก็บเงินไปแล้ว")

        Me.Text = POSLanguageFunction.GetLanguageText(iLangID, 16, "พิมพ์รายการสินค้าอีกครั้งหนึ่ง")

    End Sub
#End Region

    ''' <summary>
    ''' Opens the reprint summary form modally with this form's transaction, staff and reason, plus
    ''' True.
    ''' </summary>
    Private Sub xcmdReprintJobOrderSummaryPrice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdReprintJobOrderSummaryPrice.Click
        Dim frmPrintJobOrderSummary As New frmReprintOrderSummary(clsVariable, _transDetail, _reprintStaffID, _reprintReason, True)

        frmPrintJobOrderSummary.ShowDialog()
    End Sub

    Private Sub xcmdReprintCloseTransactionOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdReprintCloseTransactionOrder.Click

    End Sub

    ''' <summary>
    ''' Opens frmKDSJumpToFirstOrder modally with the same transaction, staff and reason this form
    ''' was given.
    ''' </summary>
    Private Sub MyXPButton1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyXPButton1.Click
        Dim frmJumpFirstOrder As New frmKDSJumpToFirstOrder(clsVariable, _transDetail, _reprintStaffID, _reprintReason)
        frmJumpFirstOrder.ShowDialog()
    End Sub
End Class
