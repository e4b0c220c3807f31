''' <summary>
''' Collects the details of an item that is not in the product list (name, amount, price, VAT type,
''' comment, discount and service-charge flags, and optionally a kitchen printer and a product
''' group) and hands them back through read-only properties. The constructor first reads defaults
''' from program property 79, then decides from the database and computer settings whether to show
''' the printer and product-group sections, shrinking the form for each hidden one. The Load handler
''' resets the inputs and, when an order ID above zero was given, refills them from that saved
''' order. Submit validates the inputs, copies them into the private fields behind the properties,
''' and clears the cancel flag; the caller reads ClickCancel after the form closes to know whether
''' to use the values.
''' </summary>
Friend Class frmAddOtherProduct
    Inherits System.Windows.Forms.Form

    Private Const FORM_WIDTH As Integer = 452
    Private Const FORM_HEIGHT As Integer = 574
    Private Const FORM_WIDTHWITHOUTPRINTER As Integer = 452
    Private Const FORM_HEIGHTWITHOUTPRINTER As Integer = 490

    ''' <summary>
    ''' Parallel to the printer combo: printerID(k) is the ID of the printer shown at combo index k.
    ''' It stays empty when the printer section is hidden.
    ''' </summary>
    Private printerID() As Integer
    ''' <summary>
    ''' Set by the constructor from program property 34; it controls whether the group combo is
    ''' filled, checked and read.
    ''' </summary>
    Private bolAddProductGroupToOther As Boolean
    ''' <summary>
    ''' Rows in the same order as the group combo items but shifted by one, because combo index 0 is
    ''' a placeholder.
    ''' </summary>
    Private dtProductGroup As DataTable

    Private clsVariable As ClassGlobalVariable

    Private _transDetail As POSTypeClass.Data_TransactionDetail
    Private _editOrderID As Integer

    Public ReadOnly Property ClickCancel() As Boolean
        Get
            Return _clickCancel
        End Get
    End Property
    Public ReadOnly Property OtherProductComment() As String
        Get
            Return Trim(txtOtherProductComment.Text)
        End Get
    End Property
    Public ReadOnly Property OtherProductName() As String
        Get
            Return Trim(txtOtherProductName.Text)
        End Get
    End Property
    Public ReadOnly Property OtherProductAmount() As Decimal
        Get
            Return _otherProductAmount
        End Get
    End Property
    Public ReadOnly Property OtherProductPrice() As Decimal
        Get
            Return _otherProductPrice
        End Get
    End Property
    Public ReadOnly Property OtherProductVATType() As Integer
        Get
            Return _otherProductVATType
        End Get
    End Property
    Public ReadOnly Property OtherProductGroupID() As Integer
        Get
            Return _otherProductGroupID
        End Get
    End Property
    ''' <summary>
    ''' Checkbox state as 1 or 0 rather than Boolean.
    ''' </summary>
    Public ReadOnly Property OtherProductHasServiceCharge() As Integer
        Get
            If chkOtherProductHasServiceCharge.Checked Then
                Return 1
            Else
                Return 0
            End If
        End Get
    End Property
    Public ReadOnly Property OtherProductDiscountAllow() As Integer
        Get
            If chkOtherProductAllowDiscount.Checked Then
                Return 1
            Else
                Return 0
            End If
        End Get
    End Property
    Public ReadOnly Property OtherProductPrinterID() As Integer
        Get
            Return _otherProductPrinterID
        End Get
    End Property
    ''' <summary>
    ''' 1 only when grouped printing is chosen; separate printing, or neither option checked, gives
    ''' 0.
    ''' </summary>
    Public ReadOnly Property OtherProductPrintGroup() As Integer
        Get
            If optOtherFoodPrintSeparate.Checked Then
                Return 0
            ElseIf optOtherFoodPrintGroup.Checked Then
                Return 1
            Else
                Return 0
            End If
        End Get
    End Property
    Private _otherProductAmount As Decimal
    Private _otherProductPrice As Decimal
    Private _otherProductVATType As Integer
    Private _otherProductPrinterID As Integer
    Private _otherProductGroupID As Integer
    Private _clickCancel As Boolean

    Private defaultProductGroupCode As String
    Private defaultPrinterID As Integer
    Private defaultPrintGroup As Boolean

    Private bolSkipSelectPrinter As Boolean

    ''' <summary>
    ''' Order matters: SetControlPropertyInForm runs before the printer list is built, because it
    ''' sets defaultPrinterID and defaultPrintGroup, which the printer loop below reads.
    ''' </summary>
    Public Sub New(ByVal clsGlobalVariable As ClassGlobalVariable, ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal editOrderID As Integer)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SetControlPropertyInForm()

        clsVariable = clsGlobalVariable

        _transDetail = transDetail
        _editOrderID = editOrderID

        'check kitchen printer
        Dim bolHasKitchenPrinter As Boolean
        ' The printer section is hidden only when both there is no kitchen printer system and this
        ' computer's PrintToKitchen setting is 0; either one alone keeps it visible.
        If Not POSOrderMySQL.HasKitchenPrinterSystem(clsVariable.POSDBUtil, clsVariable.POSConn) And FrontUtil.clsUtilData.POSComputerProperty("PrintToKitchen") = 0 Then
            bolHasKitchenPrinter = False
        Else
            bolHasKitchenPrinter = True
        End If

        Dim intNewFormHeight As Integer
        Dim intNewFormWidth As Integer
        Dim i As Int16
        Dim j As Integer
        Dim dtPrinter As DataTable
        Dim szNewFormSize As Size

        ' Starting height is 574 with the printer section and 490 without; the width is 452 either
        ' way.
        If bolHasKitchenPrinter = True Then
            intNewFormWidth = FORM_WIDTH
            intNewFormHeight = FORM_HEIGHT
        Else
            intNewFormWidth = FORM_WIDTH
            intNewFormHeight = FORM_HEIGHTWITHOUTPRINTER
        End If

        ' When program property 34 is not 1, the group row is removed and every control below it
        ' moves up by the label's height, so the form is shortened by the same amount.
        If pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyValue(FrontUtil.clsUtilData.POSProgramPropertyList, 34, 0) <> 1 Then
            intNewFormHeight = intNewFormHeight - Me.lblProductGroup.Height
            Me.lblProductGroup.Visible = False
            Me.cboProductGroup.Visible = False
            Me.lblVATType.Top -= Me.lblProductGroup.Height
            Me.cboOtherProductVATType.Top -= Me.lblProductGroup.Height

            Me.lblOtherProductComment.Top -= Me.lblProductGroup.Height
            Me.txtOtherProductComment.Top -= Me.lblProductGroup.Height
            Me.chkOtherProductAllowDiscount.Top -= Me.lblProductGroup.Height
            Me.chkOtherProductHasServiceCharge.Top -= Me.lblProductGroup.Height
            Me.grbOtherProductPrinter.Top -= Me.lblProductGroup.Height
            Me.xcmdSubmitOtherProduct.Top -= Me.lblProductGroup.Height
            Me.xcmdCancel.Top -= Me.lblProductGroup.Height
            bolAddProductGroupToOther = False
        Else
            Me.lblProductGroup.Visible = True
            Me.cboProductGroup.Visible = True
            bolAddProductGroupToOther = True
        End If


        If bolHasKitchenPrinter = False Then
            ' The buttons take the place of the hidden printer group box, 8 units below its top.
            Me.xcmdSubmitOtherProduct.Top = Me.grbOtherProductPrinter.Top + 8
            Me.xcmdCancel.Top = Me.grbOtherProductPrinter.Top + 8
            Me.grbOtherProductPrinter.Visible = False
            Me.cboOtherProductPrinter.Visible = False
            Me.lblOtherProductPrinter.Visible = False
            Me.cboOtherProductPrinter.Items.Clear()
            Me.optOtherFoodPrintSeparate.Visible = False
            Me.optOtherFoodPrintGroup.Visible = False
            ' An empty array, so printer lookups in LoadEditOrderOtherProduct find nothing and
            ' leave no printer selected.
            ReDim printerID(-1)
        Else
            Me.grbOtherProductPrinter.Visible = True
            Me.cboOtherProductPrinter.Visible = True
            Me.lblOtherProductPrinter.Visible = True
            Me.optOtherFoodPrintSeparate.Visible = True
            Me.optOtherFoodPrintGroup.Visible = True
            Me.cboOtherProductPrinter.Items.Clear()

            j = 0
            ReDim printerID(-1)

            dtPrinter = POSOrderMySQL.GetPrinterList(clsVariable.POSDBUtil, clsVariable.POSConn, -2)
            ' Each printer adds one combo item and one printerID entry at the same index. j keeps
            ' the last row matching the default printer, or stays 0 so the first printer is
            ' preselected. For example, with printers 3, 5 and 8 and default 5, index 1 is
            ' selected.
            For i = 0 To dtPrinter.Rows.Count - 1
                Me.cboOtherProductPrinter.Items.Add(dtPrinter.Rows(i).Item("PrinterName"))
                ReDim Preserve printerID(i)
                printerID(i) = dtPrinter.Rows(i).Item("PrinterID")
                If dtPrinter.Rows(i).Item("PrinterID") = Me.defaultPrinterID Then
                    j = i
                End If
            Next

            If Me.cboOtherProductPrinter.Items.Count <> 0 Then
                Me.cboOtherProductPrinter.SelectedIndex = j
            End If

            Me.optOtherFoodPrintSeparate.Checked = Not defaultPrintGroup
            Me.optOtherFoodPrintGroup.Checked = defaultPrintGroup

        End If

        ' The service-charge checkbox is shown only when a nonzero service charge is configured.
        If FrontUtil.clsUtilData.POSServiceCharge <> 0 Then
            Me.chkOtherProductHasServiceCharge.Visible = True
        Else
            Me.chkOtherProductHasServiceCharge.Visible = False
        End If

        szNewFormSize = New Size(intNewFormWidth, intNewFormHeight)
        ' The computed size is scaled for the screen resolution before being applied, and the
        ' controls are scaled after it.
        MyBase.Size = clsAdjustFormAndControl.AdjustForm.AdjustSizeByScreenResolution(szNewFormSize)

        clsAdjustFormAndControl.AdjustForm.AdjustControlByScreenResolution(Me)
        clsAdjustFormAndControl.AdjustForm.AdjustControlByScreenResolution(Me.grbOtherProductPrinter)

        Me.txtOtherProductPrice.MaxLength = 10

    End Sub

    Private Sub SetControlPropertyInForm()

        Call SetTextInControl()

        Call SetOtherProductProperty()

    End Sub

    ''' <summary>
    ''' Applies the language texts; each call passes a section and item number, with a Thai fallback
    ''' text.
    ''' </summary>
    Private Sub SetTextInControl()

        lblOtherProductHeader.Text = _
            FrontUtil.POSLanguageFunction.GetLanguageText(7, 1, "เพิ่มสินค้านอกรายการ")
        lblOtherProductName.Text = _
            FrontUtil.POSLanguageFunction.GetLanguageText(7, 2, "ชื่อ")
        lblOtherProductAmount.Text = _
            FrontUtil.POSLanguageFunction.GetLanguageText(7, 3, "จำนวน")
        lblOtherProductPrice.Text = _
            FrontUtil.POSLanguageFunction.GetLanguageText(7, 4, "ราคา")
        lblVATType.Text = _
            FrontUtil.POSLanguageFunction.GetLanguageText(7, 5, "ชนิดของ VAT")
        grbOtherProductPrinter.Text = _
            FrontUtil.POSLanguageFunction.GetLanguageText(7, 6, "เลือกเครื่องพิมพ์")
        lblOtherProductPrinter.Text = _
            FrontUtil.POSLanguageFunction.GetLanguageText(7, 7, "เครื่องพิมพ์")
        optOtherFoodPrintGroup.Text = _
            FrontUtil.POSLanguageFunction.GetLanguageText(7, 8, "พิมพ์รวมกับรายการอื่น")
        optOtherFoodPrintSeparate.Text = _
            FrontUtil.POSLanguageFunction.GetLanguageText(7, 9, "พิมพ์แยกเดี่ยว")
        chkOtherProductAllowDiscount.Text = _
            FrontUtil.POSLanguageFunction.GetLanguageText(7, 10, "อนุญาตให้ลดราคา")
        chkOtherProductHasServiceCharge.Text = _
            FrontUtil.POSLanguageFunction.GetLanguageText(7, 11, "คิด service charge")
        lblOtherProductComment.Text = _
            FrontUtil.POSLanguageFunction.GetLanguageText(7, 12, "หมายเหตุ")

        xcmdOtherProductIncreaseAmount.Text = "+"
        xcmdOtherProductDecreaseAmount.Text = "-"
        xcmdSubmitOtherProduct.Text = FrontUtil.POSLanguageFunction.GetLanguageText(7, 13, "ตกลง")
        xcmdCancel.Text = FrontUtil.POSLanguageFunction.GetLanguageText(7, 14, "ยกเลิก")

        ' The item order matters: the selected index (0, 1 or 2) is returned directly as
        ' OtherProductVATType, and edited orders select by their stored VAT type.
        cboOtherProductVATType.Items.Clear()
        cboOtherProductVATType.Items.Add(FrontUtil.POSLanguageFunction.GetLanguageText(7, 15, "สินค้าไม่มี VAT"))
        cboOtherProductVATType.Items.Add(FrontUtil.POSLanguageFunction.GetLanguageText(7, 16, "ราคารวม VAT แล้ว"))
        cboOtherProductVATType.Items.Add(FrontUtil.POSLanguageFunction.GetLanguageText(7, 17, "ราคายังไม่รวม VAT"))
        ' The shop's receipt VAT setting picks the preselected type: 2 selects index 2, 0 selects
        ' index 0, and any other value selects index 1.
        Select Case FrontUtil.clsUtilData.POSShopProperty("DisplayReceiptVATableType")
            Case 2
                cboOtherProductVATType.SelectedIndex = 2
            Case 0
                cboOtherProductVATType.SelectedIndex = 0
            Case Else
                cboOtherProductVATType.SelectedIndex = 1
        End Select

        lblProductGroup.Text = FrontUtil.POSLanguageFunction.GetLanguageText(7, 18, "กลุ่มสินค้า")

        Me.Text = FrontUtil.POSLanguageFunction.GetLanguageText(7, 19, "เพิ่มสินค้านอกรายการ")

    End Sub

    ''' <summary>
    ''' Group loading must happen before LoadEditOrderOtherProduct, which searches dtProductGroup to
    ''' reselect the saved group.
    ''' </summary>
    Private Sub frmAddOtherProduct_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If bolAddProductGroupToOther Then
            Call LoadProductGroupIntoCombo()
        End If

        ' Starts as cancelled, so closing the form any way other than a successful submit reports
        ' a cancel.
        _clickCancel = True
        txtOtherProductName.Text = ""
        txtOtherProductAmount.Text = "1"
        txtOtherProductPrice.Text = ""
        txtOtherProductComment.Text = ""
        chkOtherProductAllowDiscount.Checked = True

        txtOtherProductName.Select()

        ' Runs after the defaults are set, so a saved order overrides them.
        If _editOrderID > 0 Then
            Call LoadEditOrderOtherProduct()
        End If

    End Sub

    ''' <summary>
    ''' Reads program property 79 twice: its numeric value sets bolSkipSelectPrinter (false only for
    ''' 2), and its text value is split on commas into group code, printer ID and print-group flag.
    ''' </summary>
    Private Sub SetOtherProductProperty()

        Dim i As Integer

        i = pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyValue(FrontUtil.clsUtilData.POSProgramPropertyList, 79, 0)
        Select Case i
            Case 2
                Me.bolSkipSelectPrinter = False
            Case Else
                Me.bolSkipSelectPrinter = True
        End Select

        Dim txtValue As String = pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyTextValue(FrontUtil.clsUtilData.POSProgramPropertyList, 79, "")
        Dim strSplit() As String = Split(txtValue, ",")
        If strSplit.Length >= 1 Then
            defaultProductGroupCode = Trim(strSplit(0))
        Else
            defaultProductGroupCode = ""
        End If

        ' A missing or non-numeric second part gives -1, which matches no listed printer ID unless
        ' one is -1. For example, "A1, 7, 1" gives code "A1", printer 7 and grouped printing.
        If strSplit.Length >= 2 Then
            txtValue = Trim(strSplit(1))
            If Not IsNumeric(txtValue) Then
                defaultPrinterID = -1
            Else
                defaultPrinterID = CInt(txtValue)
            End If

        Else
            defaultPrinterID = -1
        End If

        defaultPrintGroup = False
        ' Any numeric third part other than 0 turns grouped printing on; a non-numeric part leaves
        ' it off.
        If strSplit.Length >= 3 Then
            txtValue = Trim(strSplit(2))
            If Not IsNumeric(txtValue) Then
                'do nothing
            Else
                If CInt(txtValue) = 0 Then
                    defaultPrintGroup = False
                Else
                    defaultPrintGroup = True
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Index 0 is the placeholder, so each group sits at its row index plus one. j stays 0
    ''' (placeholder) unless a row's GroupCode equals the default code; with a match on row 2, index
    ''' 3 is selected.
    ''' </summary>
    Private Sub LoadProductGroupIntoCombo()

        Dim i As Integer
        Dim j As Integer

        dtProductGroup = POSDBSQLFront.POSProductSQL.ListProductGroup(clsVariable.POSDBUtil, clsVariable.POSConn, FrontUtil.clsUtilData.POSShopID, FrontUtil.clsUtilData.POSComputerID, "")

        Me.cboProductGroup.Items.Clear()
        Me.cboProductGroup.Items.Add(FrontUtil.POSLanguageFunction.GetLanguageText(7, 20, "-----เลือกกลุ่มสินค้า-----"))
        j = 0
        For i = 0 To dtProductGroup.Rows.Count - 1
            cboProductGroup.Items.Add(dtProductGroup.Rows(i).Item("GroupName"))
            If defaultProductGroupCode <> "" Then
                If dtProductGroup.Rows(i).Item("GroupCode") = Me.defaultProductGroupCode Then
                    j = i + 1
                End If
            End If
        Next

        Me.cboProductGroup.SelectedIndex = j

    End Sub

    ''' <summary>
    ''' Fills the inputs from the saved detail row of this order in the current transaction; if no
    ''' row is found, the reset values from Load stay.
    ''' </summary>
    Private Sub LoadEditOrderOtherProduct()

        Dim i As Integer
        Dim dtOrderDetail As DataTable

        dtOrderDetail = POSOrderMySQL.GetSingleOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                           _transDetail.TransactionID, _transDetail.ComputerID, _
                                                           _editOrderID)
        If dtOrderDetail.Rows.Count = 0 Then
            Exit Sub
        End If

        ' DBNull is replaced in the row itself before it is assigned to the text boxes.
        If IsDBNull(dtOrderDetail.Rows(0)("OtherFoodName")) Then
            dtOrderDetail.Rows(0)("OtherFoodName") = ""
        End If
        txtOtherProductName.Text = dtOrderDetail.Rows(0)("OtherFoodName")
        If IsDBNull(dtOrderDetail.Rows(0)("Comment")) Then
            dtOrderDetail.Rows(0)("Comment") = ""
        End If
        txtOtherProductComment.Text = dtOrderDetail.Rows(0)("Comment")
        txtOtherProductAmount.Text = _
            Format(dtOrderDetail.Rows(0)("Amount"), FrontUtil.clsUtilData.StringFormat_Amount)
        txtOtherProductPrice.Text = _
            Format(dtOrderDetail.Rows(0)("Price"), FrontUtil.clsUtilData.StringFormat_Price)

        If dtOrderDetail.Rows(0)("HasServiceCharge") = 1 Then
            chkOtherProductHasServiceCharge.Checked = True
        Else
            chkOtherProductHasServiceCharge.Checked = False
        End If

        If dtOrderDetail.Rows(0)("DiscountAllow") = 1 Then
            chkOtherProductAllowDiscount.Checked = True
        Else
            chkOtherProductAllowDiscount.Checked = False
        End If

        ' The stored VAT type is clamped to 0 through 2 so it is a valid combo index; for example
        ' 5 becomes 2 and -1 becomes 0.
        If dtOrderDetail.Rows(0)("VATType") > 2 Then
            dtOrderDetail.Rows(0)("VATType") = 2
        ElseIf dtOrderDetail.Rows(0)("VATType") < 0 Then
            dtOrderDetail.Rows(0)("VATType") = 0
        End If
        cboOtherProductVATType.SelectedIndex = dtOrderDetail.Rows(0)("VATType")

        ' If the saved printer is not in printerID, no printer stays selected and submit reports
        ' -1.
        cboOtherProductPrinter.SelectedIndex = -1
        For i = 0 To printerID.Length - 1
            If dtOrderDetail.Rows(0)("PrinterID") = printerID(i) Then
                cboOtherProductPrinter.SelectedIndex = i
                Exit For
            End If
        Next

        If bolAddProductGroupToOther Then

            ' The placeholder is selected unless a matching GroupID is found, in which case
            ' validation will ask for a group on submit.
            Me.cboProductGroup.SelectedIndex = 0
            For i = 0 To dtProductGroup.Rows.Count - 1
                If dtOrderDetail.Rows(0)("OtherProductGroupID") = dtProductGroup.Rows(i).Item("GroupID") Then
                    cboProductGroup.SelectedIndex = i + 1
                    Exit For
                End If
            Next

        End If

    End Sub

    Private Sub xcmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdCancel.Click

        _clickCancel = True
        Me.Close()

    End Sub

    ''' <summary>
    ''' Checks run in a fixed order: name, amount, price, then group. The first failure shows a
    ''' message, moves focus to the offending control and returns False. The amount must be above 0,
    ''' but a price of exactly 0 is accepted.
    ''' </summary>
    Private Function CheckValidOtherProduct() As Boolean

        If Trim(txtOtherProductName.Text) = "" Then
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog( _
                FrontUtil.POSLanguageFunction.GetLanguageText(7, 22, "กรุณาใส่ชื่อสินค้าด้วย"), _
                FrontUtil.POSLanguageFunction.GetLanguageText(7, 21, "ไม่สามารถดำเนินการต่อได้"), _
                MessageBoxIcon.Exclamation)
            txtOtherProductName.Select()
            Return False
        End If

        If Not IsNumeric(txtOtherProductAmount.Text) Then
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog( _
                FrontUtil.POSLanguageFunction.GetLanguageText(7, 23, "กรุณาใส่จำนวนสินค้าด้วย"), _
                FrontUtil.POSLanguageFunction.GetLanguageText(7, 21, "ไม่สามารถดำเนินการต่อได้"), _
                MessageBoxIcon.Exclamation)
            txtOtherProductAmount.Select()
            Return False
        ElseIf CDec(txtOtherProductAmount.Text) <= 0 Then
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog( _
                FrontUtil.POSLanguageFunction.GetLanguageText(7, 24, "จำนวนสินค้าต้องมากกว่า 0"), _
                FrontUtil.POSLanguageFunction.GetLanguageText(7, 21, "ไม่สามารถดำเนินการต่อได้"), _
                MessageBoxIcon.Exclamation)
            txtOtherProductAmount.Select()
            Return False
        End If

        If Not IsNumeric(txtOtherProductPrice.Text) Then
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog( _
                FrontUtil.POSLanguageFunction.GetLanguageText(7, 25, "กรุณาใส่ราคาสินค้าด้วย"), _
                FrontUtil.POSLanguageFunction.GetLanguageText(7, 21, "ไม่สามารถดำเนินการต่อได้"), _
                MessageBoxIcon.Exclamation)
            txtOtherProductPrice.Select()
            Return False
        ElseIf CDec(txtOtherProductPrice.Text) < 0 Then
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog( _
                FrontUtil.POSLanguageFunction.GetLanguageText(7, 26, "ราคาสินค้าต้องมากกว่าหรือเท่ากับ 0"), _
                FrontUtil.POSLanguageFunction.GetLanguageText(7, 21, "ไม่สามารถดำเนินการต่อได้"), _
                MessageBoxIcon.Exclamation)
            txtOtherProductPrice.Select()
            Return False
        End If

        ' The placeholder at index 0 counts as no group chosen.
        If bolAddProductGroupToOther Then
            If cboProductGroup.SelectedIndex = 0 Then
                POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog( _
                    FrontUtil.POSLanguageFunction.GetLanguageText(7, 27, "กรุณาเลือกกลุ่มสินค้าก่อน"), _
                    FrontUtil.POSLanguageFunction.GetLanguageText(7, 21, "ไม่สามารถดำเนินการต่อได้"), _
                    MessageBoxIcon.Exclamation)
                cboProductGroup.Select()
                Return False
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' The output fields are set only after validation passes, and _clickCancel becomes False only
    ''' here.
    ''' </summary>
    Private Sub xcmdSubmitOtherProduct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdSubmitOtherProduct.Click

        If Not CheckValidOtherProduct() Then
            Exit Sub
        End If

        ' Parsed as Double and stored in Decimal fields.
        _otherProductAmount = CDbl(txtOtherProductAmount.Text)
        _otherProductPrice = CDbl(txtOtherProductPrice.Text)
        ' No printer selected, including when none is listed, is reported as -1.
        If cboOtherProductPrinter.SelectedIndex < 0 Then
            _otherProductPrinterID = -1
        Else
            _otherProductPrinterID = printerID(cboOtherProductPrinter.SelectedIndex)
        End If
        _otherProductVATType = cboOtherProductVATType.SelectedIndex
        If bolAddProductGroupToOther Then
            If cboProductGroup.SelectedIndex = 0 Then
                _otherProductGroupID = 0
            Else
                ' Subtracting one undoes the placeholder offset, so combo index 3 reads row 2.
                _otherProductGroupID = dtProductGroup.Rows(cboProductGroup.SelectedIndex - 1).Item("GroupID")
            End If
        Else
            _otherProductGroupID = 0
        End If

        _clickCancel = False
        Me.Close()

    End Sub

    ''' <summary>
    ''' Non-numeric or non-positive text resets to 1; otherwise one is added and the result is
    ''' formatted with the amount format, so "2" becomes 3 in that format.
    ''' </summary>
    Private Sub cmdOtherProductIncreaseAmount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdOtherProductIncreaseAmount.Click
        If Not IsNumeric(txtOtherProductAmount.Text) Then
            txtOtherProductAmount.Text = 1
        ElseIf txtOtherProductAmount.Text <= 0 Then
            txtOtherProductAmount.Text = 1
        Else
            txtOtherProductAmount.Text = Format(txtOtherProductAmount.Text + 1, FrontUtil.clsUtilData.StringFormat_Amount)
        End If
    End Sub

    ''' <summary>
    ''' Any value of 1 or less drops to 0, which the amount check rejects on submit; "1.5" becomes
    ''' 0.5 in the amount format.
    ''' </summary>
    Private Sub cmdOtherProductDecreaseAmount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdOtherProductDecreaseAmount.Click
        If Not IsNumeric(txtOtherProductAmount.Text) Then
            txtOtherProductAmount.Text = 1
        ElseIf txtOtherProductAmount.Text <= 1 Then
            txtOtherProductAmount.Text = 0
        Else
            txtOtherProductAmount.Text = Format(txtOtherProductAmount.Text - 1, FrontUtil.clsUtilData.StringFormat_Amount)
        End If
    End Sub

    ''' <summary>
    ''' Shared by the amount and price boxes. Enter moves focus from amount to price and from price
    ''' to the VAT combo. Only digits, Backspace and one decimal point can be typed, so a minus sign
    ''' is blocked.
    ''' </summary>
    Private Sub txtOtherProductAmountAndPrice_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtOtherProductPrice.KeyPress, txtOtherProductAmount.KeyPress

        Select Case e.KeyChar
            Case ChrW(Keys.Enter)
                ' Late-bound on sender, matched by control name.
                Select Case sender.name
                    Case "txtOtherProductAmount"
                        txtOtherProductPrice.Select()
                    Case "txtOtherProductPrice"
                        cboOtherProductVATType.Select()
                End Select
            Case "0" To "9", ChrW(Keys.Back)
                'do nothing
            Case Chr(46)
                ' A second decimal point is rejected if the box's text already contains one.
                If InStr(sender.Text, ".") > 0 Then e.Handled = True
            Case Else
                e.Handled = True
        End Select

    End Sub

End Class
