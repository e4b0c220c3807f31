''' <summary>
''' A form for entering electronic voucher serial numbers to be sold under one voucher product line
''' of an order. On load it rebuilds the voucher list and the XPTable from vouchers already recorded
''' for the order, works out a customer name, and checks the product's voucher setting; if there is
''' no voucher header it warns and closes. Each serial, typed or entered with the on-screen keypad,
''' goes through CheckValidDataAndInsertEVoucherDetail, which validates it and records the purchase
''' in the database before a row is added. Delete buttons reverse a recorded purchase.
''' eVoucherDetailList and the table rows are kept index-aligned, and VoucherAddAmount gives the
''' caller the resulting voucher count.
''' </summary>
Friend Class frmAddEVoucherNumber

    ''' <summary>
    ''' An order ID of -1 makes InitialEVoucherDetailList skip loading existing vouchers, so the
    ''' list starts empty.
    ''' </summary>
    Private _orderID As Integer
    Private _voucherProductID As Integer
    Private _voucherProductName As String
    Private _voucherPricePerUnit As Decimal
    ''' <summary>
    ''' Transaction the vouchers belong to. Its TransacionName is filled in here when it is empty
    ''' and a voucher is added.
    ''' </summary>
    Private _transDetail As POSTypeClass.Data_TransactionDetail
    ''' <summary>
    ''' Number of vouchers currently in eVoucherDetailList, reset on every refresh. It is set to 0
    ''' when the form closes because the product has no voucher setting.
    ''' </summary>
    Private _voucherAddAmount As Decimal

    ''' <summary>
    ''' Customer name last known to be stored. A new voucher is compared against it to decide
    ''' whether the stored name must be updated.
    ''' </summary>
    Private currentCustomerName As String
    ''' <summary>
    ''' Kept at the same indexes as xptAddEVoucherDetail rows, because a clicked row index is used
    ''' directly as the list index when deleting.
    ''' </summary>
    Private eVoucherDetailList As List(Of AddProductEVoucherDetail_Data)
    Private delVoucherSerialNumber As List(Of String)
    ''' <summary>
    ''' The product's voucher setting. VoucherHeader in row 0 must equal each voucher's PromoCode
    ''' and is also passed on when the purchase is recorded.
    ''' </summary>
    Private dtProductVoucherDetail As DataTable
    Private clsVariable As ClassGlobalVariable
    ''' <summary>
    ''' Text box that the keypad buttons write into. In this form it is always the voucher number
    ''' box.
    ''' </summary>
    Private txtTarget As TextBox

    ''' <summary>
    ''' Design-time size, scaled to the screen resolution in the constructor.
    ''' </summary>
    Private Const FORM_WIDTH As Integer = 988
    Private Const FORM_HEIGHT As Integer = 541
    ''' <summary>
    ''' Column positions in the voucher table, matching the layout built in
    ''' InsertEVoucherDataIntoTableListview.
    ''' </summary>
    Private Const POS_VOUCHERNUMBER As Integer = 1
    Private Const POS_DELETEVOUCHER As Integer = 2

    ''' <summary>
    ''' Read by the caller after the form closes. It is a count of vouchers, not money. Multiply by
    ''' the unit price for the value.
    ''' </summary>
    ReadOnly Property VoucherAddAmount() As Decimal
        Get
            VoucherAddAmount = _voucherAddAmount
        End Get
    End Property
    ''' <summary>
    ''' Only stores its arguments and sets captions. All database reads happen in the Load handler,
    ''' so the global variable's POSDBUtil and POSConn must be usable before the form is shown.
    ''' </summary>
    Public Sub New(ByVal clsGlobalVariable As ClassGlobalVariable, _
                   ByVal transDetail As POSTypeClass.Data_TransactionDetail, _
                   ByVal orderID As Integer, _
                   ByVal voucherProductID As Integer, _
                   ByVal voucherProductName As String, _
                   ByVal voucherProductPrice As Decimal)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        clsVariable = clsGlobalVariable
        Me.BackColor = Color.Lavender
        ' The window is sized from the design constants first, and then every child control is
        ' scaled by the same screen-resolution adjustment.
        Me.Size = clsAdjustFormAndControl.AdjustForm.AdjustSizeByScreenResolution(New System.Drawing.Size(FORM_WIDTH, FORM_HEIGHT))
        clsAdjustFormAndControl.AdjustForm.AdjustControlByScreenResolution(Me)

        _transDetail = transDetail
        _voucherProductID = voucherProductID
        _voucherProductName = voucherProductName
        _voucherPricePerUnit = voucherProductPrice
        _orderID = orderID

        SetTextInControl()
    End Sub
    ''' <summary>
    ''' Captions come from GetLanguageText by numeric keys. Keypad captions are fixed.
    ''' cmdCancel.Text is assigned twice, and the later assignment below is the one that stays.
    ''' </summary>
    Private Sub SetTextInControl()

        cmdCancel.Text = FrontUtil.POSLanguageFunction.GetLanguageText(12, 1, "Close")
        cmdKeyPadClear.Text = "C"
        cmdKeyPadBack.Text = "<<"
        cmdKeyPadZero.Text = "0"
        cmdKeyPadOne.Text = "1"
        cmdKeyPadTwo.Text = "2"
        cmdKeyPadThree.Text = "3"
        cmdKeyPadFour.Text = "4"
        cmdKeyPadFive.Text = "5"
        cmdKeyPadSix.Text = "6"
        cmdKeyPadSeven.Text = "7"
        cmdKeyPadEight.Text = "8"
        cmdKeyPadNine.Text = "9"

        lblEVoucherHeader.Text = FrontUtil.POSLanguageFunction.GetLanguageText(66, 1, "กรุณาใส่หมายเลข voucher")
        cmdCancel.Text = FrontUtil.POSLanguageFunction.GetLanguageText(66, 2, "Close")

        txtColEVoucherNumber.Text = FrontUtil.POSLanguageFunction.GetLanguageText(66, 3, "หมายเลข Voucher")
        cmdInsertEVoucher.Text = FrontUtil.POSLanguageFunction.GetLanguageText(66, 4, "บันทึกหมายเลข Voucher")
        lblVoucherName.Text = FrontUtil.POSLanguageFunction.GetLanguageText(66, 5, "ชื่อ Voucher")
        lblProductPrice.Text = FrontUtil.POSLanguageFunction.GetLanguageText(66, 6, "ราคา")
        lblCustomerName.Text = FrontUtil.POSLanguageFunction.GetLanguageText(66, 7, "ชื่อลูกค้า")
        lblEVoucherTotalAmount.Text = FrontUtil.POSLanguageFunction.GetLanguageText(66, 8, "จำนวนทั้งหมด")
        lblEVoucherTotalPrice.Text = FrontUtil.POSLanguageFunction.GetLanguageText(66, 9, "ราคาทั้งหมด")

        ' The panel header and the window title use the same text key.
        lblHeader.Text = FrontUtil.POSLanguageFunction.GetLanguageText(66, 10, "รายละเอียดของ Voucher ที่ซื้อ")

        Me.Text = FrontUtil.POSLanguageFunction.GetLanguageText(66, 10, "รายละเอียดของ Voucher ที่ซื้อ")


    End Sub

#Region " Insert Product E Voucher Detail "

    ''' <summary>
    ''' Same insert path as pressing Enter in the voucher number box.
    ''' </summary>
    Private Sub cmdInsertCouponVoucher_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdInsertEVoucher.Click

        CheckValidDataAndInsertEVoucherDetail()

    End Sub

#End Region

#Region "Xpt Coupon Voucher Button"

    ''' <summary>
    ''' Only clicks in column 2, the delete column, act. The row index is passed as the list index,
    ''' which relies on the table and the list staying aligned.
    ''' </summary>
    Private Sub xptEditCouponVoucher_CellButtonClicked(ByVal sender As Object, ByVal e As XPTable.Events.CellButtonEventArgs) Handles xptAddEVoucherDetail.CellButtonClicked

        Dim colIndex As Integer

        colIndex = e.Column
        If colIndex = 2 Then
            DeleteEVoucher(e.Cell.Row.Index)
        End If

    End Sub

#Region " Delete E Voucher "

    ''' <summary>
    ''' Reverses the purchase in the database first. Only if that succeeds are the table row and the
    ''' list entry at the same index removed. On failure the error is shown and both are left
    ''' unchanged.
    ''' </summary>
    Private Sub DeleteEVoucher(ByVal indexInList As Integer)

        ' Guards against a click when the table has no rows.
        If xptAddEVoucherDetail.TableModel.Rows.Count = 0 Then Exit Sub

        Dim eVoucherDetailRemove As AddProductEVoucherDetail_Data

        Dim msgError As String

        eVoucherDetailRemove = eVoucherDetailList.Item(indexInList)

        msgError = ""
        If Not POSEVoucherModule.POSEVoucherModule.PurchaseEVoucher_ReSetStatusAndDeletePurchaseInfoWhenDeletePurchaseVoucherByVoucherNumber(clsVariable.POSDBUtil, _
                                                                                                                                              clsVariable.POSConn, _
                                                                                                                                              _transDetail, _
                                                                                                                                              _orderID, _
                                                                                                                                              eVoucherDetailRemove.VoucherSerialNumber, _
                                                                                                                                              msgError) Then

            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(msgError, FrontUtil.POSLanguageFunction.GetLanguageText(10, 6, "ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        ' Removing from both collections at the same index keeps them aligned. The refresh then
        ' recomputes the totals, for example 3 vouchers at 100 becomes 2 and 200.
        xptAddEVoucherDetail.TableModel.Rows.RemoveAt(indexInList)
        eVoucherDetailList.RemoveAt(indexInList)

        Call RefreshEVoucherTotalAmountPrice()

    End Sub

#End Region

#End Region

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' The keypad target is set before loading. InitialEVoucherDetailList may close the form when
    ''' the product has no voucher setting.
    ''' </summary>
    Private Sub frmAddEVoucherNumber_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        txtTarget = txtEVoucherNumber
        InitialEVoucherDetailList()

        ' If a customer name was found, focus goes straight to the voucher number. Otherwise the
        ' cashier is sent to enter a name first.
        If Trim(txtCustomerName.Text) <> "" Then
            txtEVoucherNumber.Select()
        Else
            txtCustomerName.Select()
        End If

    End Sub


#Region "E Voucher No"

    ''' <summary>
    ''' Enter on a blank box only keeps focus. Any other key is handled by the text box as usual.
    ''' </summary>
    Private Sub txtEVoucherNumber_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtEVoucherNumber.KeyPress

        Select Case e.KeyChar

            Case Chr(Keys.Enter)
                If Trim(txtEVoucherNumber.Text) = "" Then
                    txtEVoucherNumber.Select()
                    Exit Sub
                End If

                CheckValidDataAndInsertEVoucherDetail()
        End Select

    End Sub

    Private Sub txtEVoucherNumber_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtEVoucherNumber.Enter
        txtTarget = txtEVoucherNumber
    End Sub

    ''' <summary>
    ''' Called after every rejected entry and after a successful one, so the box is empty and
    ''' focused for the next serial.
    ''' </summary>
    Private Sub ClearEVoucherTextBox()

        txtEVoucherNumber.Text = ""
        txtEVoucherNumber.Select()

    End Sub

#End Region

#Region "Initial E Voucher Detail list "

    ''' <summary>
    ''' Rebuilds all per-form state from the database. Customer name precedence is: the last
    ''' non-null CustomerName among this order's vouchers, then the name from the transaction's
    ''' voucher purchase data, then the transaction name. The product setting is checked only after
    ''' the screen is filled.
    ''' </summary>
    Private Sub InitialEVoucherDetailList()


        eVoucherDetailList = New List(Of AddProductEVoucherDetail_Data)
        delVoucherSerialNumber = New List(Of String)
        xptAddEVoucherDetail.TableModel.Rows.Clear()
        currentCustomerName = ""
        If _orderID <> -1 Then
            Dim dtVoucherNumber As DataTable
            dtVoucherNumber = POSOrderMySQL.EVoucher_GetCurrentPurchaseEVoucherDetail(clsVariable.POSDBUtil, _
                                                                                           clsVariable.POSConn, _
                                                                                           _transDetail.TransactionID, _
                                                                                           _transDetail.ComputerID, _
                                                                                           _orderID)
            Dim i As Integer
            For i = 0 To dtVoucherNumber.Rows.Count - 1
                ' Vouchers already stored get -1 as the third value, while ones added in this form
                ' get 0.
                eVoucherDetailList.Add(AddProductEVoucherDetail_Data.NewProductEVoucherDetail(_orderID, _
                                                                                  _voucherProductID, _
                                                                                  -1, _
                                                                                  dtVoucherNumber.Rows(i)("VoucherSerialNumber"), _
                                                                                  dtVoucherNumber.Rows(i)("VoucherNo")))

                InsertEVoucherDataIntoTableListview(dtVoucherNumber.Rows(i)("VoucherSerialNumber"))
                ' The name is overwritten on each row that has a value, so the last non-null row
                ' wins.
                If IsDBNull(dtVoucherNumber.Rows(i)("CustomerName")) = False Then
                    currentCustomerName = dtVoucherNumber.Rows(i)("CustomerName")
                End If
            Next
        End If
        ' The transaction-wide lookup runs when no row gave a name or the order is new.
        If currentCustomerName = "" Then
            currentCustomerName = POSOrderMySQL.EVoucher_GetCustomerNameFromPurchaseEVoucherDetail(clsVariable.POSDBUtil, _
                                                                                           clsVariable.POSConn, _
                                                                                           _transDetail.TransactionID, _
                                                                                           _transDetail.ComputerID)
            If currentCustomerName = "" Then
                currentCustomerName = _transDetail.TransacionName
            End If
        End If

        txtCustomerName.Text = currentCustomerName
        txtVoucherName.Text = _voucherProductName
        txtProductPrice.Text = Format(_voucherPricePerUnit, FrontUtil.clsUtilData.StringFormat_Price)

        ' Totals are shown from the loaded list before the setting check, which may still close
        ' the form.
        Call RefreshEVoucherTotalAmountPrice()

        '---- Check E Voucher Setting in Product property ----'
        dtProductVoucherDetail = POSOrderMySQL.EVoucher_GetEVoucherProductSetting(clsVariable.POSDBUtil, clsVariable.POSConn, _voucherProductID)
        ' A missing setting row or a blank VoucherHeader both lead to the same warning and close.
        If dtProductVoucherDetail.Rows.Count = 0 Then
            ' Not found E Voucher Setting for this product, can not add E Voucher in this product 
            GoTo MsgNotHaveVoucherSetting
        End If

        ' DBNull is replaced with an empty string in the in-memory table so that the Trim check
        ' here and the later PromoCode comparison work on a string.
        If IsDBNull(dtProductVoucherDetail.Rows(0)("VoucherHeader")) = True Then
            dtProductVoucherDetail.Rows(0)("VoucherHeader") = ""
        End If

        If Trim(dtProductVoucherDetail.Rows(0)("VoucherHeader")) = "" Then
            GoTo MsgNotHaveVoucherSetting
        End If


        ' Jumps past the warning block when the setting is valid.
        GoTo FnExitHaveSetting

MsgNotHaveVoucherSetting:

        POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(FrontUtil.POSLanguageFunction.GetLanguageText(66, _
                                                                                                               11, _
                                                                                                               "ไม่พบการตั้งค่าข้อมูลของ Voucher นี้ ไม่อนุญาตให้ทำการเพิ่ม/แก้ไข Voucher นี้"), _
                                                                     FrontUtil.POSLanguageFunction.GetLanguageText(10, _
                                                                                                                   6, _
                                                                                                                   "ไม่สามารถดำเนินการต่อได้"), _
                                                                             MessageBoxIcon.Warning)

        ' Input is disabled and the count is set to 0 before closing, so the caller reads 0 added
        ' vouchers.
        txtEVoucherNumber.Select()
        txtEVoucherNumber.Enabled = False
        cmdInsertEVoucher.Enabled = False
        xptAddEVoucherDetail.Enabled = False
        _voucherAddAmount = 0
        Me.Close()

        Exit Sub

FnExitHaveSetting:

    End Sub
#End Region

#Region "Refresh E Voucher Total Amount and Price"

    ''' <summary>
    ''' The amount is the list count and the price is count × unit price, for example 3 vouchers ×
    ''' 150.00 = 450.00.
    ''' </summary>
    Private Sub RefreshEVoucherTotalAmountPrice()
        Dim eVoucherTotalPrice As Decimal

        _voucherAddAmount = eVoucherDetailList.Count
        eVoucherTotalPrice = _voucherAddAmount * _voucherPricePerUnit

        txtEVoucherTotalAmount.Text = Format(_voucherAddAmount, FrontUtil.clsUtilData.StringFormat_Amount)
        txtEVoucherTotalPrice.Text = Format(eVoucherTotalPrice, FrontUtil.clsUtilData.StringFormat_Price)
    End Sub

#End Region

#Region "Add Product Voucher Detail into list + listview"

    ''' <summary>
    ''' Checks run in this order: customer name, blank serial, duplicate in this form, voucher
    ''' lookup, PromoCode against the product header, already sold, ValidateEVoucherData for adding,
    ''' and then recording the purchase. Each failure shows a message and clears the box. The name
    ''' update, the list and the table change only after the purchase is recorded.
    ''' </summary>
    Private Sub CheckValidDataAndInsertEVoucherDetail()
        Dim eVoucherData As New POSEVoucherModule.EVoucher_Data
        Dim msgError As String
        Dim eVoucherSerial As String

        If Trim(txtCustomerName.Text) = "" Then
            'ใส่ชื่อลูกค้า
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(FrontUtil.POSLanguageFunction.GetLanguageText(66, 14, "กรุณาใส่ชื่อลูกค้า"), FrontUtil.POSLanguageFunction.GetLanguageText(10, 6, "ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Warning)
            txtCustomerName.Select()
            Exit Sub
        End If

        ' Uppercasing the box first makes the serial used for the duplicate check and the lookup
        ' uppercase.
        txtEVoucherNumber.Text = UCase(txtEVoucherNumber.Text)

        eVoucherSerial = Trim(txtEVoucherNumber.Text)
        If eVoucherSerial = "" Then
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(FrontUtil.POSLanguageFunction.GetLanguageText(10, 51, "กรุณใส่หมายเลข voucher ก่อน"), FrontUtil.POSLanguageFunction.GetLanguageText(10, 6, "ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Warning)
            txtEVoucherNumber.Select()
            Exit Sub
        End If

        ' A serial already in this form's list is silently cleared, with no message and no
        ' database call.
        For Each eVoucherPurchase As AddProductEVoucherDetail_Data In eVoucherDetailList
            If eVoucherPurchase.VoucherSerialNumber = eVoucherSerial Then
                ClearEVoucherTextBox()
                Exit Sub
            End If
        Next

        If Not POSEVoucherModule.POSEVoucherModule.RetrieveEVoucherDataFromCode(clsVariable.POSDBUtil, _
                                                                                clsVariable.POSConn, _
                                                                                eVoucherSerial, _
                                                                                eVoucherData) Then
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(eVoucherData.ErrorMessage, FrontUtil.POSLanguageFunction.GetLanguageText(10, 6, "ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Warning)
            ClearEVoucherTextBox()
            Exit Sub
        End If

        ' The voucher's PromoCode must equal the product's VoucherHeader. Otherwise the serial
        ' belongs to a different voucher type from the one being sold.
        If eVoucherData.PromoCode <> dtProductVoucherDetail.Rows(0)("VoucherHeader") Then
            '' Wrong Voucher Code 
            msgError = FrontUtil.POSLanguageFunction.GetLanguageText(66, 12, "หมายเลข Voucher ไม่ตรงกับประเภท voucher ที่ซื้อ")
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(msgError, FrontUtil.POSLanguageFunction.GetLanguageText(10, 6, "ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Warning)
            ClearEVoucherTextBox()
            Exit Sub
        End If

        ' Rejects serials the database already records as purchased.
        If POSOrderMySQL.EVoucher_IsVoucherSerialNumberAlreadyPurchaseData(clsVariable.POSDBUtil, _
                                                                           clsVariable.POSConn, _
                                                                           _transDetail.TransactionID, _
                                                                           _transDetail.ComputerID, _
                                                                           _orderID, _
                                                                           eVoucherSerial) Then
            '' Already Sale this Voucher 
            msgError = FrontUtil.POSLanguageFunction.GetLanguageText(66, 13, "หมายเลข Voucher นี้มีการขายไปแล้ว")
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(msgError, FrontUtil.POSLanguageFunction.GetLanguageText(10, 6, "ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Warning)
            ClearEVoucherTextBox()
            Exit Sub
        End If

        '----- Validate E Voucher Data ----'
        msgError = ""
        If Not POSEVoucherModule.POSEVoucherModule.ValidateEVoucherData(clsVariable.POSDBUtil, _
                                                                           clsVariable.POSConn, _
                                                                           _transDetail, _
                                                                           POSEVoucherModule.POSEVoucherModule.ValidateVoucherType.POS_ADD_VOUCHER, _
                                                                           eVoucherData, _
                                                                           msgError) Then
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(msgError, FrontUtil.POSLanguageFunction.GetLanguageText(10, 6, "ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Warning)
            ClearEVoucherTextBox()
            Exit Sub
        End If
        '----- End Validate E Voucher Data ----'

        msgError = ""
        ' Writes the purchase status and details. Everything after this relies on it succeeding.
        If Not POSEVoucherModule.POSEVoucherModule.PurchaseEVoucher_SetStatusAndInsertPurchaseInfoForEVoucherData(clsVariable.POSDBUtil, _
                                                                                                                  clsVariable.POSConn, _
                                                                                                                  _transDetail, _
                                                                                                                  _orderID, _
                                                                                                                  Trim(txtCustomerName.Text), _
                                                                                                                  dtProductVoucherDetail.Rows(0)("VoucherHeader"), _
                                                                                                                  eVoucherData, _
                                                                                                                  msgError) Then
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(msgError, FrontUtil.POSLanguageFunction.GetLanguageText(10, 6, "ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Warning)
            ClearEVoucherTextBox()
            Exit Sub
        End If
        ' The stored customer name for the whole transaction is updated only when the trimmed box
        ' text differs from the last known name.
        If currentCustomerName <> Trim(txtCustomerName.Text) Then
            currentCustomerName = Trim(txtCustomerName.Text)
            POSOrderMySQL.EVoucher_UpdateCustomerNameInEVoucherPurchaseData(clsVariable.POSDBUtil, _
                                                                            clsVariable.POSConn, _
                                                                            _transDetail.TransactionID, _
                                                                            _transDetail.ComputerID, _
                                                                            currentCustomerName)
        End If

        '--- Add Member Name to Transaction If Empty Member ---
        If _transDetail.TransacionName = "" Then
            ' An empty transaction name is filled with the customer name, both on the transaction
            ' object and in the database.
            _transDetail.TransacionName = currentCustomerName
            POSDiscountMySQL.UpdateMemberNameInTransaction(clsVariable.POSDBUtil, _
                                                           clsVariable.POSConn, _
                                                           _transDetail.TransactionID, _
                                                           _transDetail.ComputerID, _
                                                           currentCustomerName)

        End If
        '--- End Add Member Name ---

        eVoucherDetailList.Add(AddProductEVoucherDetail_Data.NewProductEVoucherDetail(_orderID, _
                                                                      _voucherProductID, _
                                                                      0, _
                                                                      eVoucherData.EVoucherNumber, _
                                                                      eVoucherData.VoucherNo))

        ' The list entry is added just above, so this row lands at the same index. The count and
        ' price are then refreshed and the box is cleared.
        Call InsertEVoucherDataIntoTableListview(eVoucherData.EVoucherNumber)
        Call RefreshEVoucherTotalAmountPrice()
        Call ClearEVoucherTextBox()

        txtEVoucherNumber.Select()
    End Sub

    ''' <summary>
    ''' Row layout is a blank column 0, the serial in column 1 and the delete caption in column 2,
    ''' which the cell-button handler checks for.
    ''' </summary>
    Private Sub InsertEVoucherDataIntoTableListview(ByVal eVoucherNumber As String)

        Dim row As XPTable.Models.Row = New XPTable.Models.Row
        row.Cells.Add(New XPTable.Models.Cell(""))
        row.Cells.Add(New XPTable.Models.Cell(eVoucherNumber))
        row.Cells.Add(New XPTable.Models.Cell(FrontUtil.POSLanguageFunction.GetLanguageText(18, 13, "ลบ")))

        xptAddEVoucherDetail.TableModel.Rows.Add(row)
    End Sub

#End Region


#Region "Key Pad press in text box"

    ''' <summary>
    ''' Each digit replaces the current selection in the target box, or inserts at the caret when
    ''' nothing is selected.
    ''' </summary>
    Private Sub cmdKeyPadOne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadOne.Click
        txtTarget.SelectedText = "1"
    End Sub

    Private Sub cmdKeyPadTwo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadTwo.Click
        txtTarget.SelectedText = "2"
    End Sub

    Private Sub cmdKeyPadThree_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadThree.Click
        txtTarget.SelectedText = "3"
    End Sub

    Private Sub cmdKeyPadFour_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadFour.Click
        txtTarget.SelectedText = "4"
    End Sub

    Private Sub cmdKeyPadFive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadFive.Click
        txtTarget.SelectedText = "5"
    End Sub

    Private Sub cmdKeyPadSix_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadSix.Click
        txtTarget.SelectedText = "6"
    End Sub

    Private Sub cmdKeyPadSeven_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadSeven.Click
        txtTarget.SelectedText = "7"
    End Sub

    Private Sub cmdKeyPadEight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadEight.Click
        txtTarget.SelectedText = "8"
    End Sub

    Private Sub cmdKeyPadNine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadNine.Click
        txtTarget.SelectedText = "9"
    End Sub

    Private Sub cmdKeyPadZero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadZero.Click
        txtTarget.SelectedText = "0"
    End Sub

    ''' <summary>
    ''' Removes the last character whatever the caret position, for example "A12" becomes "A1". An
    ''' empty box is left alone.
    ''' </summary>
    Private Sub cmdKeyPadBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadBack.Click
        If txtTarget.Text <> "" Then
            txtTarget.Text = Mid(txtTarget.Text, 1, Len(txtTarget.Text) - 1)
        End If
    End Sub

    ''' <summary>
    ''' Clears the whole target box.
    ''' </summary>
    Private Sub cmdKeyPadClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadClear.Click

        txtTarget.Text = ""
    End Sub

#End Region

End Class
