' Lists the order-submission rounds of one transaction and reprints the order summary for the
' round the user picks. On Load, the submit times are fetched into dtSubmitOrderTime and shown in
' the XPTable. The last round is then loaded into the list view through
' InsertOrderDetailByDateTime, which the table's click and selection handlers also call. That
' method sets selSubmitOrderIndex and dtOrderDetail, which the OK handler reads to build the ID
' list, resolve staff and table name, and call RePrintOrderSummaryPrice. The form closes on Cancel
' or after a successful print; on failure it shows the message and stays open.
Imports POSTypeClass
Imports clsAdjustFormAndControl

Friend Class frmReprintOrderSummary

    Private _transDetail As Data_TransactionDetail
    Private _reprintStaffID As Integer
    Private _reprintReason As String
    ''' <summary>
    ''' Passed unchanged to both POSOrderMySQL queries, so it decides which tables the submit times
    ''' and order lines are read from.
    ''' </summary>
    Private _isFromTempTable As Boolean '//ในกรณี Pre Init DB ให้ใส่เป็น False

    '//Define controls object for easy use
    Private clsVariable As ClassGlobalVariable

    '//Define Form Size
    Private Const FORM_WIDTH As Integer = 886
    Private Const FORM_HEIGHT As Integer = 597

    '//Data Type
    Private dtSubmitOrderTime As DataTable
    Private dtOrderDetail As DataTable
    ''' <summary>
    ''' Zero-based row index into dtSubmitOrderTime of the round now shown, or -1 when none is
    ''' loaded; the round number displayed and printed is this plus one.
    ''' </summary>
    Private selSubmitOrderIndex As Integer
    '//Define Position
    Private POSITION_SUBMITNO As Integer = 1
    Private POSITION_SUBMITTIME As Integer = 2
    Private POSITION_ORDERNAME As Integer = 0
    Private POSITION_ORDERAMOUNT As Integer = 1

    Private printedOrderList As List(Of ReprintOrder_Data)
    Private reprintOrderList As List(Of ReprintOrder_Data)

    '//Parameter dependencies
    ' - If you using this form for reprint old bill using TMP table.
    '   Must be set ReprintStaffID, ReprintReason, OldSeqID and _isFromTempTable = true
    Public Sub New(ByVal clsGlobal As ClassGlobalVariable, _
                   ByVal transDetail As Data_TransactionDetail, _
                   ByVal reprintStaffID As Integer, _
                   ByVal reprintReason As String, _
                   ByVal isFromTempTable As Boolean)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        '//Assign Variable
        clsVariable = clsGlobal
        '//Set Control Property In Form
        SetControlPropertyInForm()
        '//Adjust Form Size
        Dim formSize As New System.Drawing.Size(FORM_WIDTH, FORM_HEIGHT)
        ' The form is resized before its controls are adjusted, and no data is read here; the
        ' transaction fields below are only used once Load runs.
        Me.Size = AdjustForm.AdjustSizeByScreenResolution(formSize)        '//New form width
        '//Adjust Control in Form
        Call AdjustForm.AdjustControlByScreenResolution(Me)

        _transDetail = transDetail
        _reprintStaffID = reprintStaffID
        _reprintReason = reprintReason
        _isFromTempTable = isFromTempTable
    End Sub

    Private Sub InsertDataIntoOrderDetail(ByVal productName As String, ByVal amount As Decimal)
        Dim lvi As New ListViewItem

        ' The item's own text is left empty, so the product name goes into the second column and
        ' the formatted amount into the third.
        lvi.SubItems.Add(productName)
        lvi.SubItems.Add(Format(amount, _
                                FrontUtil.clsUtilData.StringFormat_Amount))

        Me.lvwOrderDetail.Items.Add(lvi)
    End Sub

    Private Sub InitialSubmitNoDetail()
        ' The same transaction and computer IDs and temp-table flag used here are used again for
        ' the detail query of each round.
        dtSubmitOrderTime = POSOrderMySQL.ListSubmitOrderDateTime(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TransactionID, _transDetail.ComputerID, _isFromTempTable)
        ' Rows are cleared first so a repeated call does not append a second copy of the list.
        Me.xptOrderSubmitTime.TableModel.Rows.Clear()

        For i As Integer = 0 To dtSubmitOrderTime.Rows.Count - 1
            Dim row As New XPTable.Models.Row()
            Me.xptOrderSubmitTime.TableModel.Rows.Add(row)
            row.Cells.Add(New XPTable.Models.Cell(""))
            ' The row is added to the model before its cells, so Rows.Count already includes it
            ' and numbering is one-based: the first row shows "1.", the third "3.".
            row.Cells.Add(New XPTable.Models.Cell(Me.xptOrderSubmitTime.TableModel.Rows.Count & "."))
            row.Cells.Add(New XPTable.Models.Cell(Format(dtSubmitOrderTime.Rows(i)("SubmitOrderDateTime"), _
                                                         FrontUtil.clsUtilData.StringFormat_Time)))
        Next

        ' With no rounds nothing is selected and selSubmitOrderIndex stays at -1, so the OK button
        ' does nothing.
        If (dtSubmitOrderTime.Rows.Count > 0) Then
            Me.xptOrderSubmitTime.EnsureVisible(dtSubmitOrderTime.Rows.Count - 1, 0)
            ' The last row is loaded by default; with three rounds this loads index 2 and the
            ' label ends in "3".
            InsertOrderDetailByDateTime(dtSubmitOrderTime.Rows.Count - 1)
        End If

    End Sub

    Private Sub InsertOrderDetailByDateTime(ByVal selIndex As Integer)
        selSubmitOrderIndex = selIndex
        ' The stored submit time is reformatted as a MySQL date-time string so it can select the
        ' order lines of exactly that round.
        Dim submitOrderDateTime As String = pRoMiSeUtil.pRoMiSeUtil.FormatDateTimeForMySQL(dtSubmitOrderTime.Rows(selIndex)("SubmitOrderDateTime"))

        ' Replaces dtOrderDetail, which the OK handler later reads, so what is printed always
        ' matches the round shown here.
        dtOrderDetail = POSOrderMySQL.GetOrderBySubmitDateTime(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TransactionID, _transDetail.ComputerID, submitOrderDateTime, _isFromTempTable, FrontUtil.clsUtilData.GetCurrentLangIDForProductName, _
                                                               FrontUtil.clsUtilData.dtOrderDetailField)
        '//Set Seat No. and Order Group No. on Data Table.
        Call RefreshTransactionModule.SetSeatAndOrderGroupNoForOrderDataTable(clsVariable, _transDetail.TransactionID, _transDetail.ComputerID, dtOrderDetail)

        Me.lblOrderDetail.Text = FrontUtil.POSLanguageFunction.GetLanguageText(9, 23, "รายชื่อสินค้าของรอบการสั่ง") & " " & _
                                 selSubmitOrderIndex + 1

        Dim i As Integer
        Dim lvi As ListViewItem
        Dim productName As String

        ' The list is cleared before refilling, so switching rounds shows only the selected
        ' round's lines.
        Me.lvwOrderDetail.Items.Clear()
        For i = 0 To dtOrderDetail.Rows.Count - 1
            lvi = New ListViewItem()
            '//get display product name from order datatable
            productName = RefreshTransactionModule.GetDisplayProductNameFromOrderDataTable(clsVariable, dtOrderDetail.Rows(i))
            ' ProductSetType -6 or -1 gets a leading minus sign on the displayed name; other types
            ' are shown as is.
            Select Case dtOrderDetail.Rows(i)("ProductSetType")
                Case -6, -1 '//Minus
                    productName = "-" & productName
            End Select
            lvi.Text = productName
            lvi.SubItems.Add(Format(dtOrderDetail.Rows(i)("Amount"), _
                                    FrontUtil.clsUtilData.StringFormat_Amount))

            ' Status 3 or 4 is shown in red; the OK handler leaves these same statuses out of the
            ' reprint.
            Select Case dtOrderDetail.Rows(i)("OrderStatusID")
                Case 3, 4 '//Cancel each order
                    lvi.ForeColor = Color.Red
            End Select

            Me.lvwOrderDetail.Items.Add(lvi)
        Next

    End Sub

    Private Sub xptOrderSubmitTime_Click(ByVal sender As Object, _
                                         ByVal e As EventArgs) Handles xptOrderSubmitTime.Click
        ' A click can leave nothing selected; the guard avoids indexing an empty selection.
        If (Me.xptOrderSubmitTime.SelectedItems.Count = 0) Then Exit Sub

        ' A click reloads the round even when the selection did not change, which re-reads its
        ' order lines.
        InsertOrderDetailByDateTime(Me.xptOrderSubmitTime.SelectedItems(0).Index)
    End Sub

    Private Sub xptOrderSubmitTime_SelectionChanged(ByVal sender As Object, _
                                                    ByVal e As XPTable.Events.SelectionEventArgs) Handles xptOrderSubmitTime.SelectionChanged
        If (Me.xptOrderSubmitTime.SelectedItems.Count = 0) Then Exit Sub

        InsertOrderDetailByDateTime(Me.xptOrderSubmitTime.SelectedItems(0).Index)
    End Sub

    Private Sub xcmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles xcmdCancel.Click
        Me.Close()
    End Sub

    Private Sub xcmdOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles xcmdOk.Click
        ' Nothing is printed until a round has been loaded.
        If (selSubmitOrderIndex = -1) Then Exit Sub

        Dim orderDetailIDAll As String = ""
        Dim i As Integer
        Dim dt As DataTable
        ' Collects the OrderDetailID of every line whose status is not 3 or 4, each followed by ",
        ' ". For example, IDs 11 (status 1), 12 (status 3) and 13 (status 2) give "11, 13, ".
        For i = 0 To dtOrderDetail.Rows.Count - 1
            Select Case dtOrderDetail.Rows(i)("OrderStatusID")
                Case 3, 4
                Case Else
                    orderDetailIDAll &= dtOrderDetail.Rows(i)("OrderDetailID") & ", "
            End Select
        Next
        If (orderDetailIDAll <> "") Then
            ' Cuts the trailing two characters ", ", so "11, 13, " becomes "11, 13".
            orderDetailIDAll = Mid(orderDetailIDAll, 1, Len(orderDetailIDAll) - 2)
        Else
            ' When every line is excluded or the round has no lines, "-1" is passed instead of an
            ' empty list.
            orderDetailIDAll = "-1"
        End If
        '//set staffCode,StaffFirstName,StaffLastName
        Dim staffCode As String
        Dim staffFirstName As String
        Dim staffLastName As String
        ' When the reprint staff is the logged-in staff, the cached code and names are used
        ' without a database lookup.
        If FrontUtil.clsUtilData.POSStaffData.iStaffID = _reprintStaffID Then
            staffCode = FrontUtil.clsUtilData.POSStaffData.szStaffCode
            staffFirstName = FrontUtil.clsUtilData.POSStaffData.szStaffFirstName
            staffLastName = FrontUtil.clsUtilData.POSStaffData.szStaffLastName
        Else
            dt = POSDBSQLFront.POSMemberStaff.GetStaffDetail(clsVariable.POSDBUtil, clsVariable.POSConn, _reprintStaffID)
            ' If no staff row is found for the reprint staff ID, the logged-in staff's code and
            ' names are used, while _reprintStaffID is still passed as the ID.
            If dt.Rows.Count = 0 Then
                staffCode = FrontUtil.clsUtilData.POSStaffData.szStaffCode
                staffFirstName = FrontUtil.clsUtilData.POSStaffData.szStaffFirstName
                staffLastName = FrontUtil.clsUtilData.POSStaffData.szStaffLastName
            Else
                staffCode = dt.Rows(0)("StaffCode")
                staffFirstName = dt.Rows(0)("StaffFirstName")
                staffLastName = dt.Rows(0)("StaffLastName")
            End If
        End If
        '//get table name
        Dim tableName As String
        ' A TableID of 0 is sent with an empty table name instead of being looked up.
        If _transDetail.TableID <> 0 Then
            tableName = POSDBSQLFront.POSManageTransaction.GetTableName(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TableID)
        Else
            tableName = ""
        End If
        ' The printed round number is one-based, matching the numbering in the table.
        Dim submitOrderNo As Integer = selSubmitOrderIndex + 1
        Dim errMessage As String = ""
        ' Sends the transaction details, the filtered ID list and the resolved staff and table
        ' name for the chosen round; when it returns False, errMessage is shown.
        If clsVariable.clsPrintJobOrder.RePrintOrderSummaryPrice(_transDetail.TransactionID, _
                                                        _transDetail.ComputerID, _
                                                        orderDetailIDAll, _
                                                        _transDetail.SaleMode, _
                                                        _transDetail.TableID, _
                                                        tableName, _
                                                        _transDetail.NoCustomer, _
                                                        _transDetail.CustomerDetail.szCustomerFullName, _
                                                        _reprintStaffID, _
                                                        staffCode, _
                                                        staffFirstName, _
                                                        staffLastName, _
                                                        _transDetail.SaleDate, _
                                                        FrontUtil.clsUtilData.POSComputerID, _
                                                        eFromScreen.POSManageOrder, _
                                                        _transDetail.IsSplitTransaction, _
                                                        submitOrderNo, _
                                                        True, _
                                                        errMessage) = False Then
            Call POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(errMessage, "", MessageBoxIcon.Warning)
            ' The form stays open after a failed print so the user can retry or cancel.
            Exit Sub
        End If
        Me.Close()
    End Sub

    Private Sub frmReprintOrderSummary_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Reset before loading so it reads -1 unless InitialSubmitNoDetail finds at least one
        ' round.
        selSubmitOrderIndex = -1
        InitialSubmitNoDetail()
    End Sub

#Region "SetConfigModuleData"

    ''' <summary>
    ''' Called from the constructor before the form is resized, so text and fonts are set before
    ''' controls are adjusted.
    ''' </summary>
    Private Sub SetControlPropertyInForm()
        Call Me.SetTextInControl()
        Call Me.SetFontInControl()
    End Sub

    Private Sub SetFontInControl()
    End Sub

    Private Sub SetTextInControl()
        ' Each caption is fetched with GetLanguageText using group 9 and an item number, with the
        ' literal text as its last argument.
        Me.lbHeader.Text = FrontUtil.POSLanguageFunction.GetLanguageText(9, 19, "พิมพ์ใบสรุปรายการอีกครั้ง")

        Me.xcmdOk.Text = FrontUtil.POSLanguageFunction.GetLanguageText(9, 2, "OK")
        Me.xcmdCancel.Text = FrontUtil.POSLanguageFunction.GetLanguageText(9, 3, "Cancel")

        Me.lblPrintedOrder.Text = FrontUtil.POSLanguageFunction.GetLanguageText(9, 20, "กรุณาเลือกรอบการสั่งรายการสินค้าที่ต้องการพิมพ์ใบสรุปอีกครั้งหนึ่ง")

        Me.txtColSubmitOrderNo.Text = FrontUtil.POSLanguageFunction.GetLanguageText(9, 21, "รอบที่")
        Me.txtColSubmitDateTime.Text = FrontUtil.POSLanguageFunction.GetLanguageText(9, 22, "เวลาที่สั่ง")

        Me.chdOrderName.Text = FrontUtil.POSLanguageFunction.GetLanguageText(9, 10, "รายการ")
        Me.chdOrderAmount.Text = FrontUtil.POSLanguageFunction.GetLanguageText(9, 11, "จำนวน")

        ' This caption is replaced when a round loads, with the round number appended.
        Me.lblOrderDetail.Text = FrontUtil.POSLanguageFunction.GetLanguageText(9, 23, "รายชื่อสินค้าของรอบการสั่ง")

        ' The window title uses its own item number 24, separate from the header's 19.
        Me.Text = FrontUtil.POSLanguageFunction.GetLanguageText(9, 24, "พิมพ์ใบสรุปรายการอีกครั้ง")
    End Sub

#End Region

End Class
