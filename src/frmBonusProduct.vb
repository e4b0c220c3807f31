' Lets the cashier pick the bonus products a promotion grants, up to a maximum number of units,
' and hands the picks back to the caller. Loading fills ten department buttons from the promotion.
' A department click fills 26 product buttons. A product click prices the product, applies the
' promotion's discount, and appends it to both the on-screen table and the parallel list
' bonusProductDataInListview. The amount-left text box is the running counter that every add and
' delete reads and writes. The form closes only through the apply button, which copies the list
' into AddBonusProductList for the caller to read.
Imports POSTypeClass
Imports POSDBSQLFront
Imports FrontUtil
Imports pRoMiSeUtil
Imports POSMySQL
Imports POSAuthorizeAndMessageModule
Imports FrontCenterObjectLib
Imports POSCreateCouponVoucherNo
Imports clsAdjustFormAndControl

''' <summary>
''' Callers pass the transaction, promotion ID and discount type through the constructor, and should
''' set MaximumAmountCanAdd and PromotionHeader before the form loads, because Load copies both into
''' controls only once.
''' </summary>
Friend Class frmBonusProduct
    '''-----------------------------------------------------------------------------
    '''Common Class and Module Variable Declaration...
    Private _addBonusProductList As List(Of AddBonusProduct_Data)
    ''' <summary>
    ''' Gets one new, empty DataTable for every new row added; it starts as an empty array in the
    ''' constructor and is exposed through AddUnSelectComponent.
    ''' </summary>
    Private _bonusUnSelectComponent() As DataTable
    ''' <summary>
    ''' Read only by the apply button, where the value InsertBonusProduct turns on the
    ''' skip-promotion prompt.
    ''' </summary>
    Private _bonusDiscountType As DiscountType
    ''' <summary>
    ''' Promotion key used by the department and product queries, and by clearing the promotion from
    ''' the order details.
    ''' </summary>
    Private _promotionNPriceID As Integer
    ''' <summary>
    ''' Sale mode passed to the price and product-set lookups; the constructor sets it to 1 and
    ''' nothing in this form changes it.
    ''' </summary>
    Private _promotionSaleMode As Integer
    ''' <summary>
    ''' Upper limit on picked units. Load copies it into txtAmountLeft, and the apply button
    ''' compares the remaining amount with it to tell whether anything was picked.
    ''' </summary>
    Private _MaximumAmount As Integer
    Private _PromotionHeader As String

    Private _transactionID As Integer
    Private _ComputerID As Integer

    Private _transactionSaleDate As Date
    ''' <summary>
    ''' Chooses between the version 5 and version 6 bonus product queries when a department is
    ''' clicked.
    ''' </summary>
    Private _isForVersion5 As Boolean

    ''' <summary>
    ''' Design size of the form, scaled to the screen resolution in the constructor.
    ''' </summary>
    Const FORM_WIDTH As Integer = 1001
    Const FORM_HEIGHT As Integer = 685

    ''' <summary>
    ''' Cell indexes in the xptAddBonusProduct rows. Cell 0 is the blank cell that
    ''' InsertBonusProductIntoTableListview adds first, so the name lands at 1; changing the cell
    ''' order there means changing these too.
    ''' </summary>
    Const POSITION_PRODUCTNAME As Integer = 1
    Const POSITION_AMOUNT As Integer = 2
    Const POSITION_RETAILPRICE As Integer = 3
    Const POSITION_PROMOTIONPRICE As Integer = 4
    Const POSITION_DELETEBUTTON As Integer = 5

    ''' <summary>
    ''' Number of department buttons in pnlBonusProductDept and product buttons in pnlBonusProduct,
    ''' which the paging loops walk. Each value also serves as a text ID in one GetLanguageText
    ''' call, so changing it also changes that text lookup.
    ''' </summary>
    Const NUMBERBUTTON_OF_BONUSPRODUCTDEPT As Integer = 10
    Const NUMBERBUTTON_OF_BONUSPRODUCTNAME As Integer = 26

    ''' <summary>
    ''' One picked line, kept in bonusProductDataInListview at the same index as its row in
    ''' xptAddBonusProduct; adds and deletes keep both in step, and DeleteSelectBonusProduct depends
    ''' on that index match.
    ''' </summary>
    Private Class BonusProductInList_Data
        Public ProductName As String
        Public ProductID As Integer
        Public ProductAmount As Decimal
        Public ProductPrice As Decimal
        Public ProductRetailPrice As Decimal
        Public ProductSet As Integer
        Public VATType As Integer
        Public PrinterID As String
        Public HasServiceCharge As Integer
        Public StaffID As Integer
        Public RoomID As Integer
        Public SubRoomID As Integer
        Public Duration As Integer
        Public StartTime As Date
        Public StaffQueueInList As Integer
        Public CommissionPrice As Decimal
        Public CommissionPriceVAT As Decimal
        ''' <summary>
        ''' 0 for a standalone line; a set added by AddBonusProductSet gets a nonzero number, so all
        ''' lines sharing it are deleted together.
        ''' </summary>
        Public OrderLinkID As Integer
    End Class
    '''-----------------------------------------------------------------------------

    '"""""""""""""""""""""""""""-----------------------------""""""""""""""""""""""""""""'
    '''Private Function Initialize Form...
    '"""""""""""""""""""""""""""-----------------------------""""""""""""""""""""""""""""'
    Private dummySpaProductSetID As Integer
    ''' <summary>
    ''' Stays False until the apply button runs, so the Closing handler cancels every other close,
    ''' including the window's close box.
    ''' </summary>
    Private bolCanExitForm As Boolean
    ''' <summary>
    ''' Data behind the table rows, index for index.
    ''' </summary>
    Private bonusProductDataInListview As List(Of BonusProductInList_Data)

    ''' <summary>
    ''' Departments of the promotion, loaded once in Load and paged ten at a time.
    ''' </summary>
    Private dtBonusProductDept As DataTable
    ''' <summary>
    ''' Products of the clicked department. It is replaced on each department click, just before the
    ''' product buttons are refilled, and each button's Tag is a row index into it.
    ''' </summary>
    Private dtBonusProduct As DataTable

    Private clsVariable As ClassGlobalVariable

    ''' <summary>
    ''' Read only by Load and the apply button, so setting it after the form has loaded does not
    ''' change the amount-left box.
    ''' </summary>
    Public Property MaximumAmountCanAdd() As Integer
        Get
            Return _MaximumAmount
        End Get
        Set(ByVal Value As Integer)
            _MaximumAmount = Value
        End Set
    End Property

    ''' <summary>
    ''' Appended to the header text when the form loads.
    ''' </summary>
    Public Property PromotionHeader() As String
        Get
            Return _PromotionHeader
        End Get
        Set(ByVal Value As String)
            _PromotionHeader = Value
        End Set
    End Property

    ''' <summary>
    ''' Filled only when the apply button closes the form; empty before that.
    ''' </summary>
    Public ReadOnly Property AddBonusProductList() As List(Of AddBonusProduct_Data)
        Get
            Return _addBonusProductList
        End Get
    End Property

    ''' <summary>
    ''' Grows by one empty DataTable per added line and is not shrunk here.
    ''' </summary>
    Public ReadOnly Property AddUnSelectComponent() As DataTable()
        Get
            Return _bonusUnSelectComponent
        End Get
    End Property

    ''' <summary>
    ''' Also set by the constructor; used when clearing the promotion from the order details on the
    ''' skip path.
    ''' </summary>
    Public Property TransactionID() As Integer
        Get
            Return _transactionID
        End Get
        Set(ByVal Value As Integer)
            _transactionID = Value
        End Set
    End Property

    ''' <summary>
    ''' Also set by the constructor; passed with TransactionID when clearing the promotion from the
    ''' order details.
    ''' </summary>
    Public Property ComputerID() As Integer
        Get
            Return _ComputerID
        End Get
        Set(ByVal Value As Integer)
            _ComputerID = Value
        End Set
    End Property

    ''' <summary>
    ''' Date used for the sale price lookups and the package contents lookup.
    ''' </summary>
    Public Property TransactionSaleDate() As Date
        Get
            Return _transactionSaleDate
        End Get
        Set(ByVal Value As Date)
            _transactionSaleDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Stores the transaction keys, promotion ID, discount type and version flag, applies the
    ''' captions, scales the form and both button panels from the design size, and resets the
    ''' picking state; no data is queried until Load.
    ''' </summary>
    Public Sub New(ByVal clsGlobal As ClassGlobalVariable, ByVal transID As Integer, ByVal transComID As Integer, ByVal transSaleDate As Date, ByVal NPromoID As Integer, ByVal dType As DiscountType, ByVal isForVersion5 As Boolean)

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        clsVariable = clsGlobal
        ' Captions are set before scaling; Load later overwrites lblHeader with the promotion
        ' header appended.
        SetControlPropertyInForm()
        Me.Size = AdjustForm.AdjustSizeByScreenResolution(New Size(FORM_WIDTH, FORM_HEIGHT))
        AdjustForm.AdjustControlByScreenResolution(Me)

        AdjustForm.AdjustControlByScreenResolution(Me.pnlBonusProductDept)
        AdjustForm.AdjustControlByScreenResolution(Me.pnlBonusProduct)

        _addBonusProductList = New List(Of AddBonusProduct_Data)
        ' Starts at 1, so the first product set gets OrderLinkID 1 rather than the 0 that marks a
        ' standalone line.
        dummySpaProductSetID = 1

        _promotionSaleMode = 1
        ' Starts empty; each add grows it by one with ReDim Preserve.
        _bonusUnSelectComponent = New DataTable() {}

        _transactionID = transID
        _ComputerID = transComID
        _transactionSaleDate = transSaleDate

        _promotionNPriceID = NPromoID
        _bonusDiscountType = dType

        _isForVersion5 = isForVersion5

    End Sub
    ''' <summary>
    ''' Cancels any close unless the apply button set bolCanExitForm first.
    ''' </summary>
    Private Sub frmBonusProduct_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If bolCanExitForm = False Then
            e.Cancel = True
        End If
    End Sub
    ''' <summary>
    ''' Blanks all product buttons, shows the header and maximum amount, then loads the departments.
    ''' When the promotion has exactly one department, it is clicked in code so its products show at
    ''' once.
    ''' </summary>
    Private Sub frmBonusProduct_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim btnProduct As MyXPButton.MyXPButton = cmdBonusProduct1
        Dim i As Integer
        ' Walks the 26 product buttons in tab order from cmdBonusProduct1 using GetNextControl;
        ' Tag -1 marks an empty button, and each starts disabled.
        For i = 0 To NUMBERBUTTON_OF_BONUSPRODUCTNAME - 1
            btnProduct.Text = ""
            btnProduct.Enabled = False
            btnProduct.BackColor = clsBtnColor.clItem
            btnProduct.Tag = -1
            btnProduct = CType(Me.pnlBonusProduct.GetNextControl(btnProduct, True), MyXPButton.MyXPButton)
        Next

        cmdNextBonusProduct.Enabled = False
        cmdPreviousBonusProduct.Enabled = False

        bolCanExitForm = False

        '--- Initial Header
        lblHeader.Text = POSLanguageFunction.GetLanguageText(11, NUMBERBUTTON_OF_BONUSPRODUCTDEPT, "สินค้าโปรโมชั่นในกลุ่ม ") & _PromotionHeader

        '--- Initial MaximumAmount
        txtAmountLeft.Text = CStr(_MaximumAmount)

        bonusProductDataInListview = New List(Of BonusProductInList_Data)

        ' Departments for this promotion and shop, in the current language, followed by the first
        ' page of department buttons.
        dtBonusProductDept = POSDiscountMySQL.GetBonusProductDept(clsVariable.POSDBUtil, clsVariable.POSConn, _promotionNPriceID, clsUtilData.POSShopID, clsUtilData.GetCurrentLangIDForProductDeptName)
        Call LoadBonusProductDept(0)

        If dtBonusProductDept.Rows.Count = 1 Then
            cmdBonusProductDept1.PerformClick()
        End If

    End Sub
    Private Sub SetControlPropertyInForm()
        SetTextInControl()
    End Sub
    Private Sub SetTextInControl()
        Me.xcmdAddBonusProduct.Text = POSLanguageFunction.GetLanguageText(11, 1, "Apply")

        Me.lblHeader.Text = POSLanguageFunction.GetLanguageText(11, 2, "สินค้าโปรโมชั่น")
        Me.lblAmountLeft.Text = POSLanguageFunction.GetLanguageText(11, 3, "จำนวนรายการที่แถม :")

        Me.txtColProductName.Text = POSLanguageFunction.GetLanguageText(11, 4, "รายการ")
        Me.txtColAmount.Text = POSLanguageFunction.GetLanguageText(11, 5, "จน.")
        Me.txtColRetailPrice.Text = POSLanguageFunction.GetLanguageText(11, 6, "ราคาจริง")
        Me.txtColPrice.Text = POSLanguageFunction.GetLanguageText(11, 7, "ราคาโปร")
        Me.cmdColDeleteBonusProduct.Text = POSLanguageFunction.GetLanguageText(11, 8, "ลบ")

        '--- Set Form Header ---
        Me.Text = POSLanguageFunction.GetLanguageText(11, 9, "เลือกสินค้าที่แถมหรือแลกซื้อ")

    End Sub

    '"""""""""""""""""""""""""""-----------------------------""""""""""""""""""""""""""""'

    '"""""""""""""""""""""""""""-----------------------------""""""""""""""""""""""""""""'
    '''Private Function Check Out of Stock product before add to bonus list...
    '"""""""""""""""""""""""""""-----------------------------""""""""""""""""""""""""""""'
    Private Sub cmdBonusProduct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBonusProduct1.Click, cmdBonusProduct10.Click, cmdBonusProduct11.Click, cmdBonusProduct12.Click, _
                cmdBonusProduct13.Click, cmdBonusProduct14.Click, cmdBonusProduct15.Click, cmdBonusProduct16.Click, cmdBonusProduct17.Click, cmdBonusProduct18.Click, cmdBonusProduct19.Click, cmdBonusProduct2.Click, _
                cmdBonusProduct20.Click, cmdBonusProduct21.Click, cmdBonusProduct22.Click, cmdBonusProduct23.Click, cmdBonusProduct24.Click, cmdBonusProduct25.Click, cmdBonusProduct26.Click, cmdBonusProduct3.Click, _
                cmdBonusProduct4.Click, cmdBonusProduct5.Click, cmdBonusProduct6.Click, cmdBonusProduct7.Click, cmdBonusProduct8.Click, cmdBonusProduct9.Click

        ' Ignores clicks once no amount is left, using the amount-left box as the counter.
        If CDbl(Me.txtAmountLeft.Text) = 0 Then
            Exit Sub
        End If

        Dim errorMessage As String = ""
        ' sender.Tag is the product's row index in dtBonusProduct, set by LoadBonusProductButton.
        Dim prodData As POSTypeClass.ProductEnableExpireForAdd_Data = POSTypeClass.ProductEnableExpireForAdd_Data.NewProductEnableExpireTime(dtBonusProduct.Rows(sender.Tag))
        ' CheckValidForAddProduct gets the product's ID, name, set type, out-of-stock flag and
        ' enable/expire data from the row; on False, errorMessage is shown and nothing is added.
        If CheckValidForAddProduct(clsVariable, _transactionID, _ComputerID, CInt(dtBonusProduct.Rows(sender.Tag).Item("ProductID")), CStr(dtBonusProduct.Rows(sender.Tag).Item("ProductName")), _
                                   CInt(dtBonusProduct.Rows(sender.Tag).Item("ProductSet")), CInt(dtBonusProduct.Rows(sender.Tag).Item("IsOutOfStock")), prodData, errorMessage) = False Then
            POSFrontAuthorizeAndMessage.MessageDialog(errorMessage, POSLanguageFunction.GetLanguageText(11, 12, "สินค้ายังไม่อนุญาตให้ขาย"), MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        Dim bolHaveSet As Boolean
        Dim dtProductInProductSet As DataTable
        Dim n As Integer
        Dim errMsg As String

        ' Routes by ProductSet type. Type 1 goes to AddBonusProductSet only when one of its
        ' components has type 3, and otherwise to AddBonusProduct, as types 0, 3 and 4 do. Any
        ' other type is refused with a message.
        Select Case dtBonusProduct.Rows(sender.Tag).Item("ProductSet")
            Case 1
                bolHaveSet = False
                ' Components of the product at the current date and sale mode; an empty result
                ' means a plain add.
                dtProductInProductSet = POSProductSQL.GetProductInProductSet(clsVariable.POSDBUtil, clsVariable.POSConn, CInt(dtBonusProduct.Rows(sender.Tag).Item("ProductID")), clsUtilData.POSCurrentDate, _promotionSaleMode)
                If dtProductInProductSet.Rows.Count > 0 Then
                    For n = 0 To dtProductInProductSet.Rows.Count - 1
                        ' One type-3 component is enough; the scan stops at the first one.
                        If dtProductInProductSet.Rows(n).Item("ProductSet") = 3 Then
                            bolHaveSet = True
                            Exit For
                        End If
                    Next

                    If bolHaveSet Then
                        Call AddBonusProductSet(CInt(sender.Tag), dtProductInProductSet)
                    Else
                        Call AddBonusProduct(CInt(sender.Tag))
                    End If
                Else
                    Call AddBonusProduct(CInt(sender.Tag))
                End If
            Case 3
                Call AddBonusProduct(CInt(sender.Tag))
            Case 4
                Call AddBonusProduct(CInt(sender.Tag))
            Case 0
                Call AddBonusProduct(CInt(sender.Tag))
            Case Else
                ' The text ID here is the button-count constant, 26.
                errMsg = POSLanguageFunction.GetLanguageText(11, NUMBERBUTTON_OF_BONUSPRODUCTNAME, "โปรแกรมไม่รองรับการเพิ่มสินค้าแลก/แถมของสินค้าประเภทนี้")
                POSFrontAuthorizeAndMessage.MessageDialog(errMsg, POSLanguageFunction.GetLanguageText(11, 22, "สินค้าโปรโมชั่น"), MessageBoxIcon.Exclamation)
                Exit Sub
        End Select

    End Sub

    ''' <summary>
    ''' function สำหรับเพิ่ม สินค้าเฉพาะสินค้าชิ้น
    ''' สินค้า เป็นเมนูย่อยของ กลุ่มสินค้า 
    ''' </summary>
    Private Sub AddBonusProduct(ByVal bonusIndex As Integer)
        ' Adds one bonus line for the row at bonusIndex. The amount is asked for on set type 5 and
        ' is otherwise 1. With NotAddNewRow it is merged into an existing line; otherwise the
        ' product is priced, discounted and appended as a new table row and list entry. The amount
        ' left then drops by the amount added.
        Dim isDuplicateProduct As Boolean
        Dim bonusProductData As BonusProductInList_Data
        Dim bonusProductSalePrice As Decimal
        Dim bonusProductRetailPrice As Decimal

        Dim dtSalePrice As DataTable
        Dim k As Integer

        Dim addAmount As Decimal
        Dim productID, productSetType As Integer
        productID = CInt(dtBonusProduct.Rows(bonusIndex).Item("ProductID"))
        productSetType = CInt(dtBonusProduct.Rows(bonusIndex).Item("ProductSet"))
        '--------------------------------------------------------------------------------
        'ถ้าสินค้าเป็น หมวดหมู่ ให้ใส่จำนวนที่จะเพิ่มลงไปในรายการ
        '--------------------------------------------------------------------------------
        Dim FormEnterProductAmount As frmAddProductAmount
        Dim errMsg As String
        ' Type 5 asks for an amount; Cancel adds nothing, and an amount above what is left is
        ' refused, so entering 4 with 3 left shows the error and exits.
        If productSetType = 5 Then
            FormEnterProductAmount = New frmAddProductAmount(clsVariable, CStr(dtBonusProduct.Rows(bonusIndex).Item("ProductName")), productID)
            FormEnterProductAmount.ShowDialog()

            '--- Check User insert Enter Product Amount
            If FormEnterProductAmount.ClickCancel = True Then
                Exit Sub
            End If

            addAmount = FormEnterProductAmount.ProductAmount
            If CDec(txtAmountLeft.Text) < addAmount Then
                errMsg = POSLanguageFunction.GetLanguageText(11, 13, "ไม่สามารถเพิ่มจำนวนสินค้ามากกว่า ") & txtAmountLeft.Text & POSLanguageFunction.GetLanguageText(11, 14, " ได้ กรุณาใส่จำนวนใหม่ด้วย")
                POSFrontAuthorizeAndMessage.MessageDialog(errMsg, POSLanguageFunction.GetLanguageText(11, 15, "จำนวนสินค้ามากเกินไป"), MessageBoxIcon.Exclamation)
                Exit Sub
            End If
        Else
            addAmount = CDec(1)
        End If

        ' Types 3 and 4 never merge: Case 3 has no statements and Case 4 only clears the flag, so
        ' both go on to a new row.
        Select Case productSetType
            Case 3
            Case 4
                '--------------------------------------------------------------------------------
                'ถ้าสินค้าเป็น ชุดสินค้า ให้ ไม่ใส่ราคา ถ้าด
                '--------------------------------------------------------------------------------
                isDuplicateProduct = False
            Case Else
                ' With NotAddNewRow set, the first line with the same ProductID takes the extra
                ' amount, and its two price cells are recomputed as unit price times the new
                ' amount, so a unit price of 50 at amount 2 shows 100.
                If clsUtilData.POSAmountWhenAddOrderType = clsUtilData.AddAmountOrderType.NotAddNewRow Then
                    For k = 0 To bonusProductDataInListview.Count - 1
                        bonusProductData = bonusProductDataInListview(k)
                        If bonusProductData.ProductID = productID Then
                            isDuplicateProduct = True
                            bonusProductData.ProductAmount += addAmount
                            xptAddBonusProduct.TableModel.Rows(k).Cells(POSITION_AMOUNT).Text = Format(bonusProductData.ProductAmount, clsUtilData.StringFormat_Amount)
                            bonusProductRetailPrice = bonusProductData.ProductRetailPrice * bonusProductData.ProductAmount
                            xptAddBonusProduct.TableModel.Rows(k).Cells(POSITION_RETAILPRICE).Text = Format(bonusProductRetailPrice, clsUtilData.StringFormat_Price)

                            bonusProductSalePrice = bonusProductData.ProductPrice * bonusProductData.ProductAmount
                            xptAddBonusProduct.TableModel.Rows(k).Cells(POSITION_PROMOTIONPRICE).Text = Format(bonusProductSalePrice, clsUtilData.StringFormat_Price)
                            ' The amount left is lowered here because the Exit Sub below skips the
                            ' decrement at the end of the method.
                            Me.txtAmountLeft.Text = Format(CDec(txtAmountLeft.Text) - addAmount, clsUtilData.StringFormat_Amount)
                            Exit Sub
                        End If
                    Next
                End If
        End Select
        '--------------------------------------------------------------------------------

        If isDuplicateProduct = False Then
            ' Sale price for the transaction date. The retry with sale mode 1 runs only when
            ' another mode found nothing, which cannot happen while _promotionSaleMode stays 1.
            dtSalePrice = POSProductSQL.GetProductMainPrice(clsVariable.POSDBUtil, clsVariable.POSConn, productID, _promotionSaleMode, FormatDateForMySQL(_transactionSaleDate))

            If dtSalePrice.Rows.Count = 0 And _promotionSaleMode <> 1 Then
                dtSalePrice = POSProductSQL.GetProductMainPrice(clsVariable.POSDBUtil, clsVariable.POSConn, productID, 1, FormatDateForMySQL(_transactionSaleDate))
            End If

            ' With no price row at all, the cashier types the price into frmInsertProductPrice.
            If dtSalePrice.Rows.Count = 0 Then
                Dim frmEnterProductPrice As New frmInsertProductPrice(clsVariable, frmInsertProductPrice.DisplayInsertFor.ForProductPrice, "", 0)
                frmEnterProductPrice.ShowDialog()

                bonusProductSalePrice = frmEnterProductPrice.ProductPrice
                frmEnterProductPrice.Dispose()
            Else
                bonusProductSalePrice = dtSalePrice.Rows(0).Item("ProductPrice")
                ' A stored price of -1 means no fixed price: a type-4 package adds up its contents
                ' through ReturnPriceOfAutoCalculatePackageProduct, and other types ask the
                ' cashier.
                If bonusProductSalePrice = -1 Then
                    Select Case productSetType
                        Case 4
                            bonusProductSalePrice = ReturnPriceOfAutoCalculatePackageProduct(productID, FormatDateForMySQL(_transactionSaleDate))
                        Case Else
                            Dim frmEnterProductPrice As New frmInsertProductPrice(clsVariable, frmInsertProductPrice.DisplayInsertFor.ForProductPrice, "", 0)
                            frmEnterProductPrice.ShowDialog()

                            bonusProductSalePrice = frmEnterProductPrice.ProductPrice
                            frmEnterProductPrice.Dispose()
                    End Select
                End If
            End If

            ' A -1 still left, for example one returned from the price dialog, counts as 0.
            If bonusProductSalePrice = -1 Then
                bonusProductSalePrice = 0
            End If
            '---------------------------------------
            'คำนวณส่วนลด  แล้วบันทึกราคาที่ลบแล้วลงไป
            '---------------------------------------
            If dtBonusProduct.Rows(bonusIndex).Item("DiscountPercent") = 100 Then
                bonusProductRetailPrice = 0
            Else
                If dtBonusProduct.Rows(bonusIndex).Item("DiscountPercent") <> 0 Then
                    bonusProductRetailPrice = (bonusProductSalePrice * (100 - dtBonusProduct.Rows(bonusIndex).Item("DiscountPercent"))) / 100
                ElseIf dtBonusProduct.Rows(bonusIndex).Item("DiscountAmount") <> 0 Then
                    If dtBonusProduct.Rows(bonusIndex).Item("AmountOrPercent") = 2 Then
                        bonusProductRetailPrice = CDec(dtBonusProduct.Rows(bonusIndex).Item("DiscountAmount"))
                    Else
                        bonusProductRetailPrice = bonusProductSalePrice - dtBonusProduct.Rows(bonusIndex).Item("DiscountAmount")
                    End If

                    If bonusProductRetailPrice < 0 Then
                        bonusProductRetailPrice = 0
                    End If
                Else
                    bonusProductRetailPrice = bonusProductSalePrice
                End If

                ' Only the non-free path is rounded, using the shop's price rounding type and
                ' digit count.
                bonusProductRetailPrice = RoundingPrice(bonusProductRetailPrice, clsUtilData.POSProductPriceRoundType, RoundTo.DoNotRound, clsUtilData.POSNoDigitForRoundingDecimal)
            End If

            Dim StaffQueueNoInList As Integer
            Dim StaffID As Integer
            Dim RoomID As Integer
            Dim SubRoomID As Integer
            Dim ProductDurationTime As Integer
            Dim ProductStartTime As Date
            ' Both branches do the same thing: no staff, room or duration, a start time of now,
            ' and one empty DataTable appended. ReDim Preserve to the old Length raises the upper
            ' bound by one, so with 2 entries the new table goes to index 2.
            Select Case productSetType
                Case 3
                    StaffID = 0
                    RoomID = 0
                    SubRoomID = 0
                    ProductStartTime = Now
                    ProductDurationTime = 0
                    StaffQueueNoInList = 0
                    ReDim Preserve _bonusUnSelectComponent(_bonusUnSelectComponent.Length)
                    _bonusUnSelectComponent(_bonusUnSelectComponent.Length - 1) = New DataTable
                Case Else
                    StaffID = 0
                    RoomID = 0
                    SubRoomID = 0
                    ProductStartTime = Now
                    ProductDurationTime = 0
                    StaffQueueNoInList = 0
                    ReDim Preserve _bonusUnSelectComponent(_bonusUnSelectComponent.Length)
                    _bonusUnSelectComponent(_bonusUnSelectComponent.Length - 1) = New DataTable
            End Select

            ' The argument order puts the looked-up price in the retailPrice parameter and the
            ' discounted price in salePrice. The retail column therefore shows the looked-up price
            ' times the amount and the promotion column the discounted one, which the merge branch
            ' above reads back the same way.
            Call InsertBonusProductIntoTableListview( _
                        dtBonusProduct.Rows(bonusIndex).Item("ProductName"), addAmount, _
                        bonusProductSalePrice, bonusProductRetailPrice)

            ' Staff, room, commission and OrderLinkID are all 0 here; OrderLinkID 0 makes this a
            ' standalone line for deletion.
            Call InsertDataIntoBonusProductList(productID, dtBonusProduct.Rows(bonusIndex).Item("ProductName"), addAmount, bonusProductSalePrice, bonusProductRetailPrice, dtBonusProduct.Rows(bonusIndex).Item("VATType"), productSetType, StaffID, RoomID, SubRoomID, ProductStartTime, ProductDurationTime, StaffQueueNoInList, CDec(0), CDec(0), 0, CInt(dtBonusProduct.Rows(bonusIndex).Item("HasServiceCharge")), CStr(dtBonusProduct.Rows(bonusIndex).Item("PrinterID")))

        End If

        ' For a type-5 amount of 2 with 5 left, the box then shows 3.
        txtAmountLeft.Text = Format(CDec(txtAmountLeft.Text) - addAmount, clsUtilData.StringFormat_Amount)

    End Sub

    ''' <summary>
    ''' Package price as each component's ProductPrice added once per unit of its ProductAmount, so
    ''' 2 units at 30 and 1 at 50 give 110. A component with amount 0 adds nothing, and an empty
    ''' package gives 0.
    ''' </summary>
    Private Function ReturnPriceOfAutoCalculatePackageProduct(ByVal packageProductID As Integer, ByVal saleDate As String) As Decimal
        Dim totalPackageProductPrice As Decimal
        Dim dtProductNameInPackage As DataTable = POSPackageMySQL.GetProductNameInPackage(clsVariable.POSDBUtil, clsVariable.POSConn, packageProductID, saleDate)
        Dim i, j As Integer
        For i = 0 To dtProductNameInPackage.Rows.Count - 1
            For j = 0 To CInt(dtProductNameInPackage.Rows(i).Item("ProductAmount") - 1)
                totalPackageProductPrice += dtProductNameInPackage.Rows(i).Item("ProductPrice")
            Next
        Next

        Return totalPackageProductPrice

    End Function

    ''' <summary>
    ''' function สำหรับเพิ่ม สินค้าชุดสินค้า (คือสินค้า)
    ''' </summary>
    Private Sub AddBonusProductSet(ByVal bonusIndex As Integer, ByVal dtProductInProductSet As DataTable)
        ' Adds a product set as one line of amount 1. It is priced and discounted like
        ' AddBonusProduct but without the package auto-price, and tagged with a fresh OrderLinkID
        ' so that deleting it removes every line carrying that link.
        Dim bonusProductSalePrice As Decimal
        Dim bonusProductRetailPrice As Decimal
        Dim bonusProductPriceExcludeVAT As Decimal
        Dim dtSalePrice As DataTable

        Dim productID As Integer

        productID = CInt(dtBonusProduct.Rows(bonusIndex).Item("ProductID"))
        ' Same lookup and fallbacks as AddBonusProduct: a missing price or -1 asks the cashier,
        ' and a -1 left over becomes 0.
        dtSalePrice = POSProductSQL.GetProductMainPrice(clsVariable.POSDBUtil, clsVariable.POSConn, productID, _promotionSaleMode, FormatDateForMySQL(_transactionSaleDate))
        If dtSalePrice.Rows.Count = 0 And _promotionSaleMode <> 1 Then
            dtSalePrice = POSProductSQL.GetProductMainPrice(clsVariable.POSDBUtil, clsVariable.POSConn, productID, 1, FormatDateForMySQL(_transactionSaleDate))
        End If

        If dtSalePrice.Rows.Count = 0 Then
            Dim frmEnterProductPrice As New frmInsertProductPrice(clsVariable, frmInsertProductPrice.DisplayInsertFor.ForProductPrice, "", 0)
            frmEnterProductPrice.ShowDialog()
            bonusProductSalePrice = frmEnterProductPrice.ProductPrice
            frmEnterProductPrice.Dispose()
        Else
            bonusProductSalePrice = dtSalePrice.Rows(0).Item("ProductPrice")
            If bonusProductSalePrice = -1 Then
                Dim frmEnterProductPrice As New frmInsertProductPrice(clsVariable, frmInsertProductPrice.DisplayInsertFor.ForProductPrice, "", 0)
                frmEnterProductPrice.ShowDialog()
                bonusProductSalePrice = frmEnterProductPrice.ProductPrice
                frmEnterProductPrice.Dispose()
            End If
        End If

        If bonusProductSalePrice = -1 Then
            bonusProductSalePrice = 0
        End If

        '---------------------------------------
        'คำนวณส่วนลด  แล้วบันทึกราคาที่ลบแล้วลงไป
        '---------------------------------------
        If dtBonusProduct.Rows(bonusIndex).Item("DiscountPercent") = 100 Then
            bonusProductRetailPrice = 0
        Else
            If dtBonusProduct.Rows(bonusIndex).Item("DiscountPercent") <> 0 Then
                bonusProductRetailPrice = (bonusProductSalePrice * (100 - dtBonusProduct.Rows(bonusIndex).Item("DiscountPercent"))) / 100
            ElseIf dtBonusProduct.Rows(bonusIndex).Item("DiscountAmount") <> 0 Then
                If dtBonusProduct.Rows(bonusIndex).Item("AmountOrPercent") = 2 Then
                    bonusProductRetailPrice = CDec(dtBonusProduct.Rows(bonusIndex).Item("DiscountAmount"))
                Else
                    bonusProductRetailPrice = bonusProductSalePrice - dtBonusProduct.Rows(bonusIndex).Item("DiscountAmount")
                End If

                If bonusProductRetailPrice < 0 Then
                    bonusProductRetailPrice = 0
                End If
            Else
                bonusProductRetailPrice = bonusProductSalePrice
            End If

            bonusProductRetailPrice = RoundingPrice(bonusProductRetailPrice, clsUtilData.POSProductPriceRoundType, RoundTo.DoNotRound, clsUtilData.POSNoDigitForRoundingDecimal)
        End If

        Select Case dtBonusProduct.Rows(bonusIndex).Item("VATType")
            Case 1
                bonusProductPriceExcludeVAT = CalculateProductPriceExcludeVAT(bonusProductSalePrice, clsUtilData.POSShopVAT)
            Case 2, 0
                bonusProductPriceExcludeVAT = bonusProductSalePrice
        End Select

        Call InsertBonusProductIntoTableListview( _
       dtBonusProduct.Rows(bonusIndex).Item("ProductName"), CDec(1), _
       bonusProductSalePrice, bonusProductRetailPrice)

        ' OrderLinkID comes from dummySpaProductSetID, which is advanced right after, so sets
        ' added in one session get 1, 2, 3 and never share a link.
        Call InsertDataIntoBonusProductList(productID, dtBonusProduct.Rows(bonusIndex).Item("ProductName"), CDec(1), bonusProductSalePrice, bonusProductRetailPrice, dtBonusProduct.Rows(bonusIndex).Item("VATType"), dtBonusProduct.Rows(bonusIndex).Item("ProductSet"), 0, 0, 0, Now, 0, 0, CDec(0), CDec(0), dummySpaProductSetID, CInt(dtBonusProduct.Rows(bonusIndex).Item("HasServiceCharge")), CStr(dtBonusProduct.Rows(bonusIndex).Item("PrinterID")))

        ReDim Preserve _bonusUnSelectComponent(_bonusUnSelectComponent.Length)
        _bonusUnSelectComponent(_bonusUnSelectComponent.Length - 1) = _
                          New DataTable

        dummySpaProductSetID += 1

        ' A set always uses exactly one unit of the amount left, with the box text converted
        ' through CInt.
        Me.txtAmountLeft.Text = CInt(Me.txtAmountLeft.Text) - 1

    End Sub

    ''' <summary>
    ''' Copies the values into a new entry appended at the end of bonusProductDataInListview. It is
    ''' called right after InsertBonusProductIntoTableListview so that the list and table indexes
    ''' stay aligned.
    ''' </summary>
    Private Sub InsertDataIntoBonusProductList(ByVal productID As Integer, _
                                               ByVal productName As String, ByVal addAmount As Decimal, _
                                               ByVal retailPrice As Decimal, ByVal salePrice As Decimal, _
                                               ByVal VATType As Integer, _
                                               ByVal productType As Integer, ByVal roomID As Integer, _
                                               ByVal subRoomID As Integer, ByVal staffID As Integer, _
                                               ByVal startTime As Date, _
                                               ByVal durationTime As Integer, _
                                               ByVal staffQueueNoInList As Integer, _
                                               ByVal commPrice As Decimal, ByVal commVAT As Decimal, _
                                               ByVal orderLink As Integer, ByVal hasServiceCharge As Integer, ByVal printerID As String)
        Dim bonusProductList As New BonusProductInList_Data

        bonusProductList.ProductName = productName
        bonusProductList.ProductID = productID
        bonusProductList.ProductAmount = addAmount
        bonusProductList.ProductRetailPrice = retailPrice
        bonusProductList.ProductPrice = salePrice
        bonusProductList.VATType = VATType

        bonusProductList.ProductSet = productType
        bonusProductList.StaffID = staffID
        bonusProductList.RoomID = roomID
        bonusProductList.SubRoomID = subRoomID
        bonusProductList.Duration = durationTime
        bonusProductList.StartTime = startTime
        bonusProductList.StaffQueueInList = staffQueueNoInList
        bonusProductList.CommissionPrice = commPrice
        bonusProductList.CommissionPriceVAT = commVAT

        bonusProductList.OrderLinkID = orderLink
        bonusProductList.HasServiceCharge = hasServiceCharge
        bonusProductList.PrinterID = printerID

        bonusProductDataInListview.Add(bonusProductList)

    End Sub

    ''' <summary>
    ''' Builds a row whose cells match the POSITION constants: a blank cell 0, the name, the amount,
    ''' amount × retailPrice, amount × salePrice, and the delete text. With amount 2 and prices 40
    ''' and 0, the price cells show 80 and 0.
    ''' </summary>
    Private Sub InsertBonusProductIntoTableListview(ByVal productName As String, _
                      ByVal addAmount As Decimal, ByVal retailPrice As Decimal, ByVal salePrice As Decimal)
        Dim trow As New XPTable.Models.Row

        trow.Cells.Add(New XPTable.Models.Cell(""))
        trow.Cells.Add(New XPTable.Models.Cell(productName))
        trow.Cells.Add(New XPTable.Models.Cell(Format(addAmount, clsUtilData.StringFormat_Amount)))
        trow.Cells.Add(New XPTable.Models.Cell(Format(addAmount * retailPrice, clsUtilData.StringFormat_Price)))
        trow.Cells.Add(New XPTable.Models.Cell(Format(addAmount * salePrice, clsUtilData.StringFormat_Price)))
        trow.Cells.Add(New XPTable.Models.Cell(POSLanguageFunction.GetLanguageText(11, 8, "ลบ")))
        xptAddBonusProduct.TableModel.Rows.Add(trow)
    End Sub

    ''' <summary>
    ''' Loads the clicked department's products for the current date through the version 5 or 6
    ''' query. It applies the out-of-stock countdown handling when that is configured, sets names
    ''' for the current language, and shows the first page of product buttons.
    ''' </summary>
    Private Sub cmdBonusProductDept1_Click(ByVal sender As System.Object, _
                                           ByVal e As System.EventArgs) _
                                           Handles cmdBonusProductDept1.Click, cmdBonusProductDept10.Click, cmdBonusProductDept2.Click, cmdBonusProductDept3.Click, cmdBonusProductDept4.Click, cmdBonusProductDept5.Click, cmdBonusProductDept6.Click, cmdBonusProductDept7.Click, cmdBonusProductDept8.Click, cmdBonusProductDept9.Click
        Dim i As Integer
        Dim deptID As Integer
        Dim btnDept As MyXPButton.MyXPButton = cmdBonusProductDept1

        ' All ten department buttons are reset first, so only the clicked one keeps the active
        ' color.
        For i = 0 To 9
            btnDept.BackColor = clsBtnColor.clDept
            btnDept = CType(Me.pnlBonusProductDept.GetNextControl(btnDept, True), MyXPButton.MyXPButton)
        Next i

        ' The clicked button is highlighted even when its Tag is -1, which marks an empty slot and
        ' loads nothing.
        sender.BackColor = clsBtnColor.clActive
        ' check if user click on the null button
        If sender.Tag <> -1 Then
            deptID = sender.tag

            If _isForVersion5 Then
                dtBonusProduct = POSDiscountMySQL.GetBonusProductNameVersion5(clsVariable.POSDBUtil, clsVariable.POSConn, _promotionNPriceID, deptID, FormatDateTimeForMySQL(clsUtilData.POSCurrentDate))
            Else
                dtBonusProduct = POSDiscountMySQL.GetBonusProductNameVersion6(clsVariable.POSDBUtil, clsVariable.POSConn, _promotionNPriceID, deptID, FormatDateTimeForMySQL(clsUtilData.POSCurrentDate))
            End If

            If clsUtilData.POSOutOfStockType = OutOfStockProduct.Config Then
                SetProductNameAndOutOfStockForOutOfStockCountdownStockType(clsVariable, dtBonusProduct)
            End If

            FrontUtil.clsUtilData.SetProductNameBaseOnCurrentLanguageID(FrontUtil.clsUtilData.CurrentLangIDFor.ProductName, dtBonusProduct)
            Call LoadBonusProductButton(0)

            ' With a single product, cmdBonusProduct1 only gets focus; unlike the
            ' single-department case, nothing is added until the cashier presses it.
            If dtBonusProduct.Rows.Count = 1 Then
                Me.cmdBonusProduct1.Select()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows up to ten departments from row startIndex and sets the paging Tags: Previous gets
    ''' startIndex − 10 and Next gets the first row not shown. With 23 rows and startIndex 10, rows
    ''' 10–19 fill the buttons, Previous gets 0 and Next gets 20. From 20, three buttons fill and
    ''' seven are blanked.
    ''' </summary>
    Private Sub LoadBonusProductDept(ByVal startIndex As Integer)
        Dim haveNext As Boolean = False

        If startIndex > 0 Then
            cmdPreviousBonusProductDept.Enabled = True
            cmdPreviousBonusProductDept.Tag = startIndex - NUMBERBUTTON_OF_BONUSPRODUCTDEPT
        Else
            cmdPreviousBonusProductDept.Enabled = False
        End If

        Dim j As Integer = 1
        Dim i As Integer
        Dim btnDept As MyXPButton.MyXPButton = cmdBonusProductDept1

        btnDept.BackColor = clsBtnColor.clDept
        ' j counts filled buttons; reaching an eleventh row means more rows remain, so the loop
        ' stops with i on that row for the Next Tag.
        For i = startIndex To dtBonusProductDept.Rows.Count - 1
            If j > NUMBERBUTTON_OF_BONUSPRODUCTDEPT Then
                If i < dtBonusProductDept.Rows.Count Then
                    haveNext = True
                Else
                    haveNext = False
                End If
                Exit For
            End If
            btnDept.Enabled = True
            btnDept.BackColor = clsBtnColor.clDept
            btnDept.Text = dtBonusProductDept.Rows(i).Item("DeptName")
            btnDept.Tag = dtBonusProductDept.Rows(i).Item("DeptID")
            btnDept = CType(Me.pnlBonusProductDept.GetNextControl(btnDept, True), MyXPButton.MyXPButton)
            j += 1
        Next

        If haveNext Then
            cmdNextBonusProductDept.Enabled = True
            cmdNextBonusProductDept.Tag = i
        Else
            cmdNextBonusProductDept.Enabled = False
            ' When rows run out, the buttons from slot j on are emptied with Tag -1; with exactly
            ' ten rows j is 11 and none are.
            For i = j To NUMBERBUTTON_OF_BONUSPRODUCTDEPT
                btnDept.Text = ""
                btnDept.Enabled = False
                btnDept.BackColor = clsBtnColor.clDept
                btnDept.Tag = -1
                btnDept = CType(Me.pnlBonusProductDept.GetNextControl(btnDept, True), MyXPButton.MyXPButton)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Same paging as LoadBonusProductDept with 26 buttons, but Tag holds the row index into
    ''' dtBonusProduct rather than an ID, which is how cmdBonusProduct_Click finds the row.
    ''' </summary>
    Private Sub LoadBonusProductButton(ByVal startIndex As Integer)
        Dim haveNext As Boolean = False
        If startIndex > 0 Then
            cmdPreviousBonusProduct.Enabled = True
            cmdPreviousBonusProduct.Tag = startIndex - NUMBERBUTTON_OF_BONUSPRODUCTNAME
        Else
            cmdPreviousBonusProduct.Enabled = False
        End If

        Dim j As Integer = 1
        Dim i As Integer
        Dim btnProduct As MyXPButton.MyXPButton = cmdBonusProduct1

        For i = startIndex To dtBonusProduct.Rows.Count - 1
            If j > NUMBERBUTTON_OF_BONUSPRODUCTNAME Then
                If i < dtBonusProduct.Rows.Count Then
                    haveNext = True
                Else
                    haveNext = False
                End If
                Exit For
            End If
            btnProduct.Enabled = True
            btnProduct.Tag = i

            btnProduct.Text = dtBonusProduct.Rows(i).Item("ProductName")
            btnProduct.Image = Nothing

            ' Out-of-stock products stay visible but are disabled and shown in the normal color.
            If dtBonusProduct.Rows(i).Item("IsOutOfStock") = 1 Then
                btnProduct.BackColor = clsBtnColor.clNormal
                btnProduct.Enabled = False
            Else
                btnProduct.BackColor = clsBtnColor.clItem
                btnProduct.Enabled = True
            End If

            btnProduct = CType(Me.pnlBonusProduct.GetNextControl(btnProduct, True), MyXPButton.MyXPButton)

            j += 1
        Next

        If haveNext Then
            cmdNextBonusProduct.Enabled = True
            cmdNextBonusProduct.Tag = i
        Else
            cmdNextBonusProduct.Enabled = False
            For i = j To NUMBERBUTTON_OF_BONUSPRODUCTNAME
                btnProduct.Text = ""
                btnProduct.Image = Nothing
                btnProduct.Enabled = False
                btnProduct.BackColor = clsBtnColor.clItem
                btnProduct.Tag = -1
                btnProduct = CType(Me.pnlBonusProduct.GetNextControl(btnProduct, True), MyXPButton.MyXPButton)
            Next
        End If

    End Sub


    Private Sub xptAddBonusProduct_CellButtonClicked(ByVal sender As Object, _
                                              ByVal e As XPTable.Events.CellButtonEventArgs) _
                                              Handles xptAddBonusProduct.CellButtonClicked

        Dim columnPosition As Integer = e.Column
        Select Case columnPosition
            ' Only the delete column acts; other cell buttons are ignored.
            Case POSITION_DELETEBUTTON
                Call DeleteSelectBonusProduct(e.Cell.Row.Index)
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Removes the clicked line and gives its units back to the amount left. A standalone line
    ''' (OrderLinkID 0) goes alone. A linked line asks for confirmation, then removes every line
    ''' with the same OrderLinkID, returning the amount only from the one whose ProductSet is 1.
    ''' </summary>
    Private Sub DeleteSelectBonusProduct(ByVal selIndex As Integer)
        Dim totalRemove As Integer
        Dim bonusProductData As BonusProductInList_Data
        totalRemove = 0

        bonusProductData = bonusProductDataInListview(selIndex)
        Select Case bonusProductData.OrderLinkID
            Case 0
                totalRemove = CInt(bonusProductData.ProductAmount)
                bonusProductDataInListview.RemoveAt(selIndex)
                xptAddBonusProduct.TableModel.Rows.RemoveAt(selIndex)
            Case Else
                Dim msg As String
                msg = POSLanguageFunction.GetLanguageText(11, 16, "เนื่องจากสินค้าที่ต้องการลบเป็นชุดสินค้า โปรแกรมจะทำการลบสินค้าอื่นที่อยู่ในชุดสินค้านี้ไปด้วย") & vbLf & _
                                POSLanguageFunction.GetLanguageText(11, 17, "คุณต้องการลบสินค้านี้ใช้หรือไม่")

                If POSFrontAuthorizeAndMessage.ConfirmDialog(msg, POSLanguageFunction.GetLanguageText(11, 18, "ยืนยันการลบ")) = System.Windows.Forms.DialogResult.No Then
                    Exit Sub
                End If

                Dim i As Integer
                Dim deletedOrderLink As Integer

                deletedOrderLink = bonusProductData.OrderLinkID

                ' Removing at i shifts later rows down, so i steps back to recheck that index; the
                ' For limit is fixed at the start, so the Count check ends the loop. With A, B and
                ' C, where B and C are linked, B goes at 1, then C at 1, then Count 1 exits.
                For i = 0 To bonusProductDataInListview.Count - 1
                    If bonusProductDataInListview.Count = 0 Or bonusProductDataInListview.Count <= i Then
                        Exit For
                    End If
                    bonusProductData = bonusProductDataInListview(i)
                    If bonusProductData.OrderLinkID = deletedOrderLink Then
                        If bonusProductData.ProductSet = 1 Then
                            totalRemove = CInt(bonusProductData.ProductAmount)
                        End If
                        ' Table row and list entry are removed at the same index to keep them
                        ' aligned.
                        xptAddBonusProduct.TableModel.Rows.RemoveAt(i)
                        bonusProductDataInListview.RemoveAt(i)
                        i -= 1
                    End If
                Next

        End Select

        ' For a standalone amount of 2 with 1 left, the box then shows 3.
        Me.txtAmountLeft.Text = CInt(txtAmountLeft.Text) + totalRemove

    End Sub

    Private Sub cmdMoveBonusProductDept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPreviousBonusProductDept.Click, cmdNextBonusProductDept.Click

        ' The Tag is the start row that LoadBonusProductDept set on the Previous or Next button.
        LoadBonusProductDept(sender.Tag)

    End Sub

    Private Sub cmdMoveBonusProduct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPreviousBonusProduct.Click, cmdNextBonusProduct.Click

        ' The Tag is the start row that LoadBonusProductButton set on the Previous or Next button.
        LoadBonusProductButton(sender.Tag)

    End Sub

    ''' <summary>
    ''' Finishes picking. With units left, it asks whether to skip the promotion (when nothing was
    ''' picked under InsertBonusProduct) or whether to stop early; No to the second prompt returns
    ''' to picking. It then copies the picked lines into AddBonusProductList and lets the form
    ''' close.
    ''' </summary>
    Private Sub xcmdAddBonusProduct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdAddBonusProduct.Click
        Dim amountLeft As Decimal = CDec(Me.txtAmountLeft.Text)
        Dim bonusProductData As BonusProductInList_Data

        '--- Check User insert Enter Product Amount
        If amountLeft > 0 Then

            Dim confirmMsg As String
            ' Taken only when nothing was picked and _bonusDiscountType is InsertBonusProduct,
            ' as passed to the constructor. Either answer closes the form; Yes also
            ' clears this promotion from the order details.
            If amountLeft = _MaximumAmount And _bonusDiscountType = DiscountType.InsertBonusProduct Then
                confirmMsg = POSLanguageFunction.GetLanguageText(11, 19, "คุณไม่ได้เลือกสินค้าโปรโมชั่นเลย คุณต้องการให้โปรแกรมข้ามการคิดโปรโมชั่นนี้หรือไม่") & vbLf & _
                                   POSLanguageFunction.GetLanguageText(11, 20, "กด Yes เพื่อให้โปรแกรมข้ามการคิดโปรโมชั่นนี้") & vbLf & _
                                   POSLanguageFunction.GetLanguageText(11, 21, "กด No ถ้าต้องการไม่ต้องการเพิ่มสินค้าและกลับไปหน้าหลัก")
                If POSFrontAuthorizeAndMessage.ConfirmDialog(confirmMsg, POSLanguageFunction.GetLanguageText(11, 22, "สินค้าโปรโมชั่น")) = DialogResult.Yes Then
                    POSDiscountMySQL.ResetNPromoPriceIDInOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, _promotionNPriceID, _transactionID, _ComputerID)
                End If
            Else
                ' Some units are still free: No keeps the form open for more picks, and Yes goes
                ' on to hand back what was picked.
                confirmMsg = POSLanguageFunction.GetLanguageText(11, 23, "สินค้าโปรโมชั่นยังสามารถเพิ่มได้อีก") & vbLf & _
                                   POSLanguageFunction.GetLanguageText(11, 24, "กด Yes ถ้าไม่ต้องการเพิ่มสินค้าและกลับไปยังหน้าหลัก") & vbLf & _
                                   POSLanguageFunction.GetLanguageText(11, 25, "กด No ถ้าต้องการกลับไปเพิ่มสินค้า")
                If POSFrontAuthorizeAndMessage.ConfirmDialog(confirmMsg, POSLanguageFunction.GetLanguageText(11, 22, "สินค้าโปรโมชั่น")) = DialogResult.No Then
                    Exit Sub
                End If
            End If
        End If

        '--- Send Information Back to Main Form ---

        _addBonusProductList.Clear()
        ' Copies in reverse, so the last line picked comes first in AddBonusProductList;
        ' OrderLinkID is not among the values passed on.
        For i As Integer = bonusProductDataInListview.Count - 1 To 0 Step -1
            bonusProductData = bonusProductDataInListview(i)
            _addBonusProductList.Add(AddBonusProduct_Data.NewBonusProductData(bonusProductData.ProductID, bonusProductData.ProductAmount, bonusProductData.ProductPrice, bonusProductData.ProductRetailPrice, bonusProductData.ProductSet, bonusProductData.VATType, bonusProductData.PrinterID, bonusProductData.HasServiceCharge, bonusProductData.StaffID, bonusProductData.RoomID, bonusProductData.SubRoomID, bonusProductData.Duration, bonusProductData.StartTime, bonusProductData.StaffQueueInList, bonusProductData.CommissionPrice, bonusProductData.CommissionPriceVAT))
        Next

        ' Set just before Close so the Closing handler lets this close through.
        bolCanExitForm = True
        Me.Close()

    End Sub

End Class
