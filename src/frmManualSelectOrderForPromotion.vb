' A dialog that lets the user choose which orders of a transaction a promotion price group should
' apply to. The constructor stores the transaction, promotion row and discount number, scales the
' form and sets captions. On Load it gathers the eligible and already-selected order IDs, builds a
' price and discount table, and fills the grid with one row per visible order, pre-checking the
' ones already selected. OK rewrites the stored selection for the price group from the checked
' rows and exposes the IDs through SelectOrderIDFromPromotion. ClickCancel stays True unless OK is
' pressed.
Imports XPTable.Models

Friend Class frmManualSelectOrderForPromotion

#Region "Local Variable"

    ''' <summary>
    ''' Supplies the database utility and connection that every POSDiscountMySQL call in this form
    ''' uses.
    ''' </summary>
    Private clsVariable As ClassGlobalVariable

#End Region

#Region "Constant"

    ''' <summary>
    ''' Design-time size, scaled to the screen resolution in the constructor before the controls are
    ''' adjusted.
    ''' </summary>
    Private Const FORM_WIDTH As Integer = 873
    Private Const FORM_HEIGHT As Integer = 634

    ''' <summary>
    ''' Cell indexes within a grid row, matching the order in which InsertDataIntoTableListview adds
    ''' cells. Cell 0 is blank and cell 8 holds the discount-allow flag, which has no constant here.
    ''' </summary>
    Private Const POSITION_SELECTEDORDER As Integer = 1
    Private Const POSITION_PRODUCTNAME As Integer = 2
    Private Const POSITION_AMOUNT As Integer = 3
    Private Const POSITION_TOTALPRICE As Integer = 4
    Private Const POSITION_DISCOUNTPRICE As Integer = 5
    Private Const POSITION_SALEPRICE As Integer = 6
    Private Const POSITION_ORDERDETAILID As Integer = 7

#End Region

#Region "Local Property"

    ''' <summary>
    ''' Set True at the end of Load and cleared only by OK, so closing the window any other way
    ''' reads as a cancel.
    ''' </summary>
    Private _clickCancel As Boolean
    ''' <summary>
    ''' Promotion row whose PriceGroupID, TypeID and AmountType fields drive the queries and
    ''' inserts.
    ''' </summary>
    Private _rPromoDetail As DataRow
    Private _discountNo As Integer
    ''' <summary>
    ''' Comma-and-space separated order IDs checked when OK was pressed, for example "11, 15". It is
    ''' empty if nothing was checked and Nothing if OK was never pressed.
    ''' </summary>
    Private _selectOrderForPromotion As String
    Public ReadOnly Property ClickCancel() As Boolean
        Get
            Return _clickCancel
        End Get

    End Property

    Public ReadOnly Property SelectOrderIDFromPromotion() As String
        Get
            Return _selectOrderForPromotion
        End Get

    End Property
#End Region

#Region "Sub New & Set Text In Control Form"

    ''' <summary>
    ''' The caller's transaction object, whose TransactionSummary is reassigned during Load and
    ''' which is exposed again through TransactionDetail.
    ''' </summary>
    Private _transDetail As POSTypeClass.Data_TransactionDetail
    Public ReadOnly Property TransactionDetail() As POSTypeClass.Data_TransactionDetail
        Get
            Return _transDetail
        End Get
    End Property

    ''' <summary>
    ''' Stores the arguments for later use by Load and OK. Captions are set here, so they exist
    ''' before the Load event fills the grid.
    ''' </summary>
    Public Sub New(ByVal clsGlobalVariable As ClassGlobalVariable, ByVal transDetail As POSTypeClass.Data_TransactionDetail, _
                   ByVal rPromo As DataRow, ByVal discountNo As Integer)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.BackColor = Color.Lavender

        clsVariable = clsGlobalVariable

        'Set Form to design size
        Me.Size = clsAdjustFormAndControl.AdjustForm.AdjustSizeByScreenResolution(New Size(FORM_WIDTH, FORM_HEIGHT))
        clsAdjustFormAndControl.AdjustForm.AdjustControlByScreenResolution(Me)

        _transDetail = transDetail
        _rPromoDetail = rPromo
        _discountNo = discountNo

        SetTextInControl()

    End Sub

#End Region

#Region "From Load"

    ''' <summary>
    ''' The grid is filled before _clickCancel is set, so cancel is the default result for any close
    ''' that does not go through OK.
    ''' </summary>
    Private Sub frmManualSelectOrderForPromotion_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        DisplayOrderDetailAndDiscountInListview()

        _clickCancel = True

    End Sub

    ''' <summary>
    ''' Builds the grid in three stages: it collects the order IDs the promotion may use, gets a
    ''' per-order DataTable of prices and discounts, optionally moves product-set discounts between
    ''' parent and child rows, and then adds one grid row per shown order.
    ''' </summary>
    Private Sub DisplayOrderDetailAndDiscountInListview()

        Dim strOrderIdSpitTest() As String
        Dim blnIsShow As Boolean
        Dim blnIsSelect As Boolean
        Dim cProductTotalPrice As Decimal
        Dim cProductCurrentDiscount As Decimal
        Dim cProductTotalNoVat As Decimal
        Dim cProductVoucherDiscount As Decimal
        Dim iDiscountAllow As Integer
        Dim TmpTable As DataTable
        ' Order IDs that can take this promotion, returned as a delimited string.
        Dim orderCanUseThisPromotion As String = POSDiscountMySQL.GetOrderIDCanUseThisPromotion(clsVariable.POSDBUtil, clsVariable.POSConn, CInt(_rPromoDetail("PriceGroupID")), _transDetail.TransactionID, _transDetail.ComputerID, CInt(_rPromoDetail("TypeID")), CInt(_rPromoDetail("AmountType")))
        Dim strOrderApplyAndSelect As String = POSDiscountMySQL.GetOrderApplyForThisPriceGroupInSelectPromotion(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TransactionID, _transDetail.ComputerID, "", CInt(_rPromoDetail("TypeID")), CInt(_rPromoDetail("PriceGroupID")), _discountNo)
        ' IDs already chosen for this price group and discount number. They are kept split so
        ' matching rows start checked; an empty string splits to one non-numeric item, so nothing
        ' is pre-checked.
        strOrderIdSpitTest = Split(strOrderApplyAndSelect, ",")
        ' Appends the already-selected IDs to the eligible ones, so both appear in the table. For
        ' example, "3, 4" plus "7" gives "3, 4, 7".
        If strOrderApplyAndSelect <> "" Then
            If orderCanUseThisPromotion <> "" Then
                orderCanUseThisPromotion = orderCanUseThisPromotion & ", "
            End If
            orderCanUseThisPromotion = orderCanUseThisPromotion & strOrderApplyAndSelect
        End If
        ' Every later lookup selects rows from TmpTable by OrderID; an order without a row is not
        ' shown in the grid.
        TmpTable = CalculateDiscountModule.GetAndSetOrderDetailForDisplayOrderDetail(clsVariable, _transDetail, orderCanUseThisPromotion)

        _transDetail.TransactionSummary = RefreshTransactionModule.CalculateAndDisplayTransactionSummaryForTransaction(clsVariable, _transDetail, False)

        'คำนวณราคาส่วนลดสำหรับรายการที่ติดลูก (จัด Set รีบิวใหม่)
        If FrontUtil.clsUtilData.POSDisplayPriceAtProductSetParent = True Then
            ' For set types 1, 7 and 6, child orders are those whose iOrderLinkID equals the
            ' parent's order ID, skipping comments. For a parent 10 with children 11 and 12, the
            ' list "11, 12, " is trimmed to "11, 12", and each discount column of the children is
            ' added to the parent's row.
            For Each OrderDetail_Parent As POSTypeClass.Data_OrderDetail In _transDetail.OrderList
                Select Case OrderDetail_Parent.iProductSetType
                    Case 1, 7, 6
                        Dim _IDListOrderChildFromParentProductSet As String = ""
                        For Each OrderDetail_Child As POSTypeClass.Data_OrderDetail In _transDetail.OrderList
                            If OrderDetail_Child.iOrderLinkID = OrderDetail_Parent.iOrderID And OrderDetail_Child.bIsComment = False Then
                                _IDListOrderChildFromParentProductSet = _IDListOrderChildFromParentProductSet & CStr(OrderDetail_Child.iOrderID) & ", "
                            End If
                        Next
                        If _IDListOrderChildFromParentProductSet <> "" Then
                            Dim OrderParentArr() As DataRow = TmpTable.Select("OrderID = " & CStr(OrderDetail_Parent.iOrderID))
                            If OrderParentArr.Length <> 0 Then
                                ' Drops the trailing ", " so the IN clause is valid.
                                _IDListOrderChildFromParentProductSet = Mid(_IDListOrderChildFromParentProductSet, 1, Len(_IDListOrderChildFromParentProductSet) - 2)
                                Dim OrderChildArr() As DataRow = TmpTable.Select("OrderID IN (" & _IDListOrderChildFromParentProductSet & ") ")

                                For intOrder As Integer = 0 To OrderChildArr.Length - 1
                                    'เอาส่วนลดของรายการลูกเข้าราคาของรายการพ่อ
                                    OrderParentArr(0)("PricePromotionDiscount") += OrderChildArr(intOrder)("PricePromotionDiscount")
                                    OrderParentArr(0)("EachProductOtherDiscount") += OrderChildArr(intOrder)("EachProductOtherDiscount")
                                    OrderParentArr(0)("OtherPercentDiscount") += OrderChildArr(intOrder)("OtherPercentDiscount")
                                    OrderParentArr(0)("MemberDiscount") += OrderChildArr(intOrder)("MemberDiscount")
                                    OrderParentArr(0)("StaffDiscount") += OrderChildArr(intOrder)("StaffDiscount")
                                    OrderParentArr(0)("CouponDiscount") += OrderChildArr(intOrder)("CouponDiscount")
                                    OrderParentArr(0)("CalculatePrice") += OrderChildArr(intOrder)("CalculatePrice")
                                    OrderParentArr(0)("VoucherDiscount") += OrderChildArr(intOrder)("VoucherDiscount")
                                Next
                            End If
                        End If
                End Select
            Next

            ' Rows for set types -1 and -6 have every discount and price column set to 0, so their
            ' amounts are neither shown nor double counted.
            For Each OrderDetail As POSTypeClass.Data_OrderDetail In _transDetail.OrderList
                Select Case OrderDetail.iProductSetType
                    Case -1, -6 'parent
                        Dim OrderParentArr() As DataRow = TmpTable.Select("OrderID = " & CStr(OrderDetail.iOrderID))
                        If OrderParentArr.Length <> 0 Then
                            'เอาส่วนลดของรายการ Parent เท่ากับ 0 (ถ้าตั้งค่าให้แปรผลตามราคาลูก)
                            OrderParentArr(0)("PricePromotionDiscount") = 0
                            OrderParentArr(0)("EachProductOtherDiscount") = 0
                            OrderParentArr(0)("OtherPercentDiscount") = 0
                            OrderParentArr(0)("MemberDiscount") = 0
                            OrderParentArr(0)("StaffDiscount") = 0
                            OrderParentArr(0)("CouponDiscount") = 0
                            OrderParentArr(0)("CalculatePrice") = 0
                            OrderParentArr(0)("VoucherDiscount") = 0
                        End If
                End Select
            Next

        End If

        cProductVoucherDiscount = 0
        ' Clears old rows so a reload does not duplicate lines.
        xptManualSelectOrder.TableModel.Rows.Clear()
        For Each _OrderDetail As POSTypeClass.Data_OrderDetail In _transDetail.OrderList
            'ข้อมูลสถานะของสินค้าที่สถานะ "ยกเลิก/คอมเม้น" ไม่แสดงรายการขึ้นในหน้า ManageOrder
            Select Case _OrderDetail.iOrderStatus
                ' Cancelled and comment orders are never listed.
                Case CInt(POSTypeClass.EmunOrderStatus.Cancel), CInt(POSTypeClass.EmunOrderStatus.Comment)
                    blnIsShow = False
                Case Else
                    'หาว่า ProductID, เลขที่ Order, SetID นั้นๆ มีใน OrderParentArr หรือยัง (ถ้ามีแล้วแสดงว่าเกิดการ Sum ยอด)
                    Dim OrderParentArr() As DataRow = TmpTable.Select("OrderID = " & CStr(_OrderDetail.iOrderID))
                    ' An order missing from TmpTable was filtered out or merged, so it is hidden.
                    If OrderParentArr.Length = 0 Then
                        'ไม่แสดงข้อมูลรายการลูกในลิสข์วิว (เพราะเอาเข้าพ่อหมดแล้ว)
                        blnIsShow = False
                    Else
                        blnIsShow = True
                    End If
            End Select
            If blnIsShow = True Then
                'คำนวณราคารวม
                Select Case _transDetail.TransactionDiscountDetail.CalculateDiscountFrom
                    Case POSTypeClass.CalculateDiscountProductBy.DiscountByRetailPrice
                        cProductTotalPrice = _OrderDetail.fAmount * _OrderDetail.fRetailPricePerUnit
                    Case Else
                        cProductTotalPrice = _OrderDetail.fTotalPrice
                End Select
                'คำนวณราคาส่วนลดทั้งหมด
                Dim SaveOrderParentDetail() As DataRow = TmpTable.Select("OrderID = " & CStr(_OrderDetail.iOrderID))
                If SaveOrderParentDetail.Length = 0 Then
                    cProductCurrentDiscount = 0
                    cProductVoucherDiscount = 0
                    cProductTotalNoVat = cProductTotalPrice
                Else
                    ' Sale price adds the voucher back to CalculatePrice: a CalculatePrice of 90
                    ' and a voucher of 10 show 100. The discount column sums the six non-voucher
                    ' discounts.
                    cProductTotalNoVat = CDec(SaveOrderParentDetail(0)("CalculatePrice") + SaveOrderParentDetail(0)("VoucherDiscount"))
                    cProductCurrentDiscount = CDec(SaveOrderParentDetail(0)("PricePromotionDiscount") + SaveOrderParentDetail(0)("MemberDiscount") + SaveOrderParentDetail(0)("StaffDiscount") + SaveOrderParentDetail(0)("CouponDiscount") + SaveOrderParentDetail(0)("EachProductOtherDiscount") + SaveOrderParentDetail(0)("OtherPercentDiscount"))
                    cProductVoucherDiscount = CDec(SaveOrderParentDetail(0)("VoucherDiscount"))
                    ' A set parent shown with merged child prices gets a discount-allow value of 0
                    ' when the display setting is on.
                    iDiscountAllow = CInt(SaveOrderParentDetail(0)("DiscountAllow"))
                    'ถ้าสินค้าตัวนี้ ถูกตั้งให้เป็นสินค้าตัวที่มองเป็นตัวแม่ (และยังสามารถใส่ส่วนลดได้) ให้หาค่า Discount ของลูก Merge ค่าส่วนลดเข้าไปให้เลย
                    If FrontUtil.clsUtilData.POSDisplayPriceAtProductSetParent = True And _OrderDetail.iProductSetType = CInt(POSTypeClass.EmunProductSetType.Parent) Then
                        'อย่าให้สามารถใส่ส่วนลดให้สินค้าตัวน้้นลงไปได้
                        iDiscountAllow = 0
                    End If
                End If
                'ตรวจสอบส่วนลดในการเลือกใช้ในหน้า Manual Select Order
                blnIsSelect = False
                ' Pre-checks the row when its order ID is among the already-selected IDs.
                ' IsNumeric skips empty items, and a leading space left by the split still
                ' converts.
                For i As Integer = 0 To strOrderIdSpitTest.Length - 1
                    If IsNumeric(strOrderIdSpitTest(i)) AndAlso _OrderDetail.iOrderID = CDbl(strOrderIdSpitTest(i)) Then
                        blnIsSelect = True
                        Exit For
                    End If
                Next
                InsertDataIntoTableListview(RefreshTransactionModule.GetDisplayProductNameFromData_OrderDetail(clsVariable, _OrderDetail), Format(_OrderDetail.fAmount, FrontUtil.clsUtilData.StringFormat_Amount), Format(cProductTotalPrice, FrontUtil.clsUtilData.StringFormat_Price), Format(cProductCurrentDiscount, FrontUtil.clsUtilData.StringFormat_Price), Format(cProductTotalNoVat, FrontUtil.clsUtilData.StringFormat_Price), CStr(_OrderDetail.iOrderID), CStr(iDiscountAllow), _OrderDetail.iOrderStatus, blnIsSelect)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Adds one grid row whose cell positions must stay aligned with the POSITION_ constants, since
    ''' OK reads the check from cell 1 and the order ID from cell 7.
    ''' </summary>
    Private Sub InsertDataIntoTableListview(ByVal productName As String, ByVal amount As String, ByVal totalPrice As String, ByVal orderDiscount As String, ByVal salePrice As String, ByVal orderID As String, ByVal discountAllow As String, ByVal orderStatus As Integer, ByVal isSelect As Boolean)

        Dim orderRow As Row

        orderRow = New Row

        orderRow.Cells.Add(New Cell(""))
        orderRow.Cells.Add(New Cell(""))
        orderRow.Cells.Add(New Cell(productName))
        orderRow.Cells.Add(New Cell(amount))
        orderRow.Cells.Add(New Cell(totalPrice))
        orderRow.Cells.Add(New Cell(orderDiscount))
        orderRow.Cells.Add(New Cell(salePrice))
        orderRow.Cells.Add(New Cell(orderID))
        orderRow.Cells.Add(New Cell(discountAllow))
        ' Cell 1 is the selection checkbox column.
        orderRow.Cells(1).Checked = isSelect
        xptManualSelectOrder.TableModel.Rows.Add(orderRow)

    End Sub

    ''' <summary>
    ''' Captions come from language section 16. The header and the window title share item 34.
    ''' </summary>
    Private Sub SetTextInControl()

        txtColProductName.Text = FrontUtil.POSLanguageFunction.GetLanguageText(16, 1, "รายการ")
        txtColProductAmount.Text = FrontUtil.POSLanguageFunction.GetLanguageText(16, 2, "จำนวน")
        txtColTotalPrice.Text = FrontUtil.POSLanguageFunction.GetLanguageText(16, 3, "ราคารวม")
        txtColCurrentDiscount.Text = FrontUtil.POSLanguageFunction.GetLanguageText(16, 4, "ส่วนลดต่างๆ")
        txtColSalePrice.Text = FrontUtil.POSLanguageFunction.GetLanguageText(16, 7, "ราคาขายจริง")
        xcmdSubmit.Text = FrontUtil.POSLanguageFunction.GetLanguageText(16, 32, "Ok")
        cmdCancel.Text = FrontUtil.POSLanguageFunction.GetLanguageText(16, 33, "Cancel")
        chkSelectAll.Text = FrontUtil.POSLanguageFunction.GetLanguageText(16, 35, "Select All")
        lblHeader.Text = FrontUtil.POSLanguageFunction.GetLanguageText(16, 34, "เลือกรายการที่ต้องการให้ส่วนลด")
        Me.Text = FrontUtil.POSLanguageFunction.GetLanguageText(16, 34, "เลือกรายการที่ต้องการให้ส่วนลด")

    End Sub
#End Region

#Region "Button Click"

    ''' <summary>
    ''' Deletes every stored selection for this price group first, so rows unchecked in this session
    ''' are removed. It then inserts one record per checked row, using the order ID text in cell 7.
    ''' </summary>
    Private Sub xcmdSubmit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdSubmit.Click

        _selectOrderForPromotion = ""
        POSDiscountMySQL.DeleteDataInOrderSelectPromotionTempFromPriceGroupID(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TransactionID, _transDetail.ComputerID, CInt(_rPromoDetail("PriceGroupID")))
        For intOrder As Integer = 0 To xptManualSelectOrder.TableModel.Rows.Count - 1
            If xptManualSelectOrder.TableModel.Rows(intOrder).Cells(POSITION_SELECTEDORDER).Checked = True Then
                POSDiscountMySQL.InsertDataInOrderSelectPromotion(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TransactionID, _transDetail.ComputerID, CInt(xptManualSelectOrder.TableModel.Rows(intOrder).Cells(POSITION_ORDERDETAILID).Text), 0, 0, CInt(_rPromoDetail("TypeID")), _discountNo, CInt(_rPromoDetail("PriceGroupID")), 0D, 0D)
                ' Builds the ID list with a trailing ", ", which is trimmed below. Checking orders
                ' 11 and 15 yields "11, 15".
                _selectOrderForPromotion &= xptManualSelectOrder.TableModel.Rows(intOrder).Cells(POSITION_ORDERDETAILID).Text & ", "
            End If
        Next
        If _selectOrderForPromotion <> "" Then
            _selectOrderForPromotion = Mid(_selectOrderForPromotion, 1, Len(_selectOrderForPromotion) - 2)
        End If

        ' Cleared before Close so the caller sees the selection as confirmed.
        _clickCancel = False
        Me.Close()

    End Sub

    Private Sub xptDisplayOrderDetail_CellButtonClicked(ByVal sender As Object, ByVal e As XPTable.Events.CellButtonEventArgs) Handles xptManualSelectOrder.CellButtonClicked

        Select Case e.Column
            Case POSITION_SELECTEDORDER

        End Select

    End Sub

    ''' <summary>
    ''' A click on any cell of a row toggles that row's checkbox, not only clicks on the checkbox
    ''' column.
    ''' </summary>
    Private Sub xptManualSelectOrder_CellClick(ByVal sender As Object, ByVal e As XPTable.Events.CellMouseEventArgs) Handles xptManualSelectOrder.CellClick

        xptManualSelectOrder.TableModel.Rows(e.Cell.Row.Index).Cells(POSITION_SELECTEDORDER).Checked = Not xptManualSelectOrder.TableModel.Rows(e.Cell.Row.Index).Cells(POSITION_SELECTEDORDER).Checked

    End Sub

    ''' <summary>
    ''' Leaves the stored selections untouched; the caller sees ClickCancel True.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click

        _clickCancel = True
        Me.Close()

    End Sub

#End Region

    ''' <summary>
    ''' Sets every row to the Select All state and overwrites individual choices, so unticking it
    ''' clears all rows.
    ''' </summary>
    Private Sub chkSelectAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSelectAll.CheckedChanged

        For intOrder As Integer = 0 To xptManualSelectOrder.TableModel.Rows.Count - 1
            xptManualSelectOrder.TableModel.Rows(intOrder).Cells(POSITION_SELECTEDORDER).Checked = chkSelectAll.Checked
        Next

    End Sub
End Class
