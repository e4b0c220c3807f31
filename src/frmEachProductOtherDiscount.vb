' Edits the special discount of one order line in a sale, as a fixed amount or a percent, entered
' through an on-screen keypad after picking a mode button. The constructor takes the line from the
' passed list by index and sets the labels, and Load then restores the saved mode and prices into
' the controls. The calculate button, the clear button and the Return key all lead to
' CheckValidDataAndCalculateOtherEachProductDiscount. It validates the input, writes the result
' through POSDiscountMySQL, updates the line in memory and sets ChangeInDiscount. When prices show
' at the set parent, a flexible drink or side set has its discount spread over the parent and its
' linked priced child lines.
Imports POSManageOrderModule.frmOtherDiscount
Friend Class frmEachProductOtherDiscount
    ''' <summary>
    ''' Read by the caller after the form closes to learn whether any discount was written, so it
    ''' can refresh the order only when needed.
    ''' </summary>
    Private _changeInDiscount As Boolean
    Public ReadOnly Property ChangeInDiscount() As Boolean
        Get
            Return _changeInDiscount
        End Get
    End Property
    Private _transDetail As POSTypeClass.Data_TransactionDetail
    Public ReadOnly Property TransactionDetail() As POSTypeClass.Data_TransactionDetail
        Get
            Return _transDetail
        End Get
    End Property
    ''' <summary>
    ''' Position of the edited line inside _otherDiscountOrderList; the flex calculation puts it
    ''' first in its list of lines to update.
    ''' </summary>
    Private _editOtherDiscountIndex As Integer
    ''' <summary>
    ''' The edited line. Every price shown and every value written comes from it, and it is also
    ''' returned through OrderForEachOtherDiscount.
    ''' </summary>
    Private _otherDiscountOrder As OtherDiscountOrder_Data
    ''' <summary>
    ''' All discountable lines of the transaction, searched for child lines whose OrderLinkID equals
    ''' the edited line's OrderID.
    ''' </summary>
    Private _otherDiscountOrderList As List(Of OtherDiscountOrder_Data)
    Public ReadOnly Property OrderForEachOtherDiscount() As OtherDiscountOrder_Data
        Get
            Return _otherDiscountOrder
        End Get
    End Property
    Private clsVariable As ClassGlobalVariable
    ''' <summary>
    ''' Base design size, which AdjustSizeByScreenResolution scales to the current screen in the
    ''' constructor.
    ''' </summary>
    Private Const FORM_WIDTH As Integer = 663
    Private Const FORM_HEIGHT As Integer = 498
    ''' <summary>
    ''' Current discount mode, which decides which text box is read and which formula runs. It is
    ''' NoDiscount until a mode button is pressed or a saved discount is restored.
    ''' </summary>
    Private oDiscountMode As OtherDiscountMode
    ''' <summary>
    ''' Text box that the keypad buttons type into. It stays Nothing until one of the discount boxes
    ''' raises the handler that sets it.
    ''' </summary>
    Private txtTarget As TextBox


#Region "New Method"
    Public Sub New(ByVal clsGlobalVariable As ClassGlobalVariable, _
                    ByVal transDetail As POSTypeClass.Data_TransactionDetail, _
                    ByVal editOtherDiscountIndex As Integer, _
                    ByVal otherDiscountOrderList As List(Of OtherDiscountOrder_Data))

        ' This call is required by the Windows Form Designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.BackColor = Color.Lavender

        'Set Class Store Global Variable 
        clsVariable = clsGlobalVariable

        'Set Form Size
        Me.Size = clsAdjustFormAndControl.AdjustForm.AdjustSizeByScreenResolution(New System.Drawing.Size(FORM_WIDTH, FORM_HEIGHT))

        'Adjust Form And Control Font 
        clsAdjustFormAndControl.AdjustForm.AdjustControlByScreenResolution(Me)

        ' The list must be stored before the index lookup below. List.Item throws if
        ' editOtherDiscountIndex is outside the list.
        _transDetail = transDetail
        _otherDiscountOrderList = otherDiscountOrderList
        _editOtherDiscountIndex = editOtherDiscountIndex
        _otherDiscountOrder = _otherDiscountOrderList.Item(editOtherDiscountIndex)

        ' Runs after _otherDiscountOrder is set, because the header label includes the line's
        ' ProductName.
        SetTextInControl()
    End Sub
#End Region

#Region "Form Event"
    Private Sub frmEachProductOtherDiscount_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Reset on each load; set to True once this line's discount has been saved.
        _changeInDiscount = False
        Call InitialButtonColor()
        LoadCurrentOtherDiscount()

        ' Caps the amount box at the character length of the formatted grand total. For example, a
        ' total that formats to 8 characters allows up to 8 typed characters.
        Dim strMaxPrice As String = Format(_transDetail.TransactionSummary.fGrandTotalPrice, FrontUtil.clsUtilData.StringFormat_Price)
        txtOtherAmountDiscount.MaxLength = Len(strMaxPrice) 'ใส่อย่างน้อยเท่ากัน
    End Sub

    Private buttonColor_NormalA, buttonColor_NormalB, buttonColor_SelectA, buttonColor_SelectB As System.Drawing.Color
    ''' <summary>
    ''' Loads the normal and selected two-colour gradients used to show which mode button is active,
    ''' then shows both buttons as normal.
    ''' </summary>
    Private Sub InitialButtonColor()
        buttonColor_NormalA = pRoMiSeUtil.pRoMiSeUtil.ColorFromRegistry("250:250:248")
        buttonColor_NormalB = pRoMiSeUtil.pRoMiSeUtil.ColorFromRegistry("240:240:234")

        buttonColor_SelectA = pRoMiSeUtil.pRoMiSeUtil.ColorFromRegistry("192:192:255")
        buttonColor_SelectB = pRoMiSeUtil.pRoMiSeUtil.ColorFromRegistry("128:128:255")

        Call SetColorInXPButton(cmdOtherPercentDiscount, True)
        Call SetColorInXPButton(cmdOtherAmountDiscount, True)
    End Sub
    ''' <summary>
    ''' Paints a keypad-style button with the normal pair when normalColor is True and with the
    ''' selected pair otherwise.
    ''' </summary>
    Private Sub SetColorInXPButton(ByVal xButton As MyXPButton.MyXPButton, ByVal normalColor As Boolean)
        If normalColor Then
            xButton.ButtonColorA = buttonColor_NormalA
            xButton.ButtonColorB = buttonColor_NormalB
        Else
            xButton.ButtonColorA = buttonColor_SelectA
            xButton.ButtonColorB = buttonColor_SelectB
        End If
    End Sub

    ''' <summary>
    ''' Also resets the mode, so a caller that wants a mode must set it after this call.
    ''' </summary>
    Private Sub ClearOtherPercentAndAmountTextBox()
        txtOtherAmountDiscount.Text = ""
        txtOtherPercentDiscount.Text = ""
        oDiscountMode = OtherDiscountMode.NoDiscount
    End Sub

    ''' <summary>
    ''' Clears the controls first, then fills them from the saved line. Under parent display it adds
    ''' in the linked child lines' prices, so the figures cover the whole set.
    ''' </summary>
    Private Sub LoadCurrentOtherDiscount()
        ' Starts from a clean state so that only the saved mode ends up enabled and highlighted.
        Call SetAllOtherDiscountControlForNotSelectDiscount()
        Dim displayTotalPriceAtParent As Boolean = False
        ' Only these three set types show their children's prices at the parent line. Any other
        ' type shows just its own figures.
        If FrontUtil.clsUtilData.POSDisplayPriceAtProductSetParent = True Then
            Select Case _otherDiscountOrder.ProductSetType
                Case POSTypeClass.ProductSetType.ChooseAMain, POSTypeClass.ProductSetType.FlexibleDrink, POSTypeClass.ProductSetType.FlexibleSide
                    displayTotalPriceAtParent = True
            End Select
        End If

        Dim dTotalPrice As Decimal = _otherDiscountOrder.TotalPrice
        Dim dAllDiscountPrice As Decimal = _otherDiscountOrder.AllDiscountPrice
        Dim dOtherDiscountPrice As Decimal = _otherDiscountOrder.OtherDiscountPrice
        Dim dSalePrice As Decimal = _otherDiscountOrder.SalePrice

        If displayTotalPriceAtParent = True Then
            ' Sums every linked child with IsFlexProductWithPrice, regardless of DiscountAllow.
            ' For example, a parent at 100 with two linked children at 20 each shows a total of
            ' 140.
            For i As Integer = 0 To _otherDiscountOrderList.Count - 1
                Dim otherDetailForFlex = _otherDiscountOrderList.Item(i)
                If (otherDetailForFlex.OrderLinkID = _otherDiscountOrder.OrderID) And otherDetailForFlex.IsFlexProductWithPrice = True Then
                    dTotalPrice += otherDetailForFlex.TotalPrice
                    dAllDiscountPrice += otherDetailForFlex.AllDiscountPrice
                    dOtherDiscountPrice += otherDetailForFlex.OtherDiscountPrice
                    dSalePrice += otherDetailForFlex.SalePrice
                End If
            Next
        End If

        txtTotalPrice.Text = Format(dTotalPrice, FrontUtil.clsUtilData.StringFormat_Price)
        txtOtherDiscount.Text = Format(dAllDiscountPrice, FrontUtil.clsUtilData.StringFormat_Price)
        If dOtherDiscountPrice <> 0 Then    'มีการใส่ส่วนลด
            ' The stored flag decides the mode to restore. Percent mode shows the stored rate
            ' (EachOtherDiscount); amount mode shows the summed discount price.
            If _otherDiscountOrder.IsEachOtherPercent = 1 Then
                oDiscountMode = OtherDiscountMode.OtherPercent
                txtOtherPercentDiscount.Text = Format(_otherDiscountOrder.EachOtherDiscount, FrontUtil.clsUtilData.StringFormat_Percent)
                txtOtherPercentDiscount.Enabled = True
                Call SetColorInXPButton(cmdOtherPercentDiscount, False)
            Else
                oDiscountMode = OtherDiscountMode.OtherAmount
                txtOtherAmountDiscount.Text = Format(dOtherDiscountPrice, FrontUtil.clsUtilData.StringFormat_Price)
                txtOtherAmountDiscount.Enabled = True
                Call SetColorInXPButton(cmdOtherAmountDiscount, False)
            End If
        Else
            ' With no saved discount, both boxes stay disabled until a mode button is pressed.
            oDiscountMode = OtherDiscountMode.NoDiscount
        End If
        ' Always shows the summed discount price, even in percent mode, where the percent box
        ' shows the rate instead.
        txtEachOtherDiscount.Text = Format(dOtherDiscountPrice, FrontUtil.clsUtilData.StringFormat_Price)
        txtSalePrice.Text = Format(dSalePrice, FrontUtil.clsUtilData.StringFormat_Price)
    End Sub

    ''' <summary>
    ''' Fills captions from GetLanguageText. The keypad captions are fixed strings.
    ''' </summary>
    Private Sub SetTextInControl()
        lblTotalPrice.Text = FrontUtil.POSLanguageFunction.GetLanguageText(16, 3, "ราคารวม")
        lblOtherDiscount.Text = FrontUtil.POSLanguageFunction.GetLanguageText(16, 4, "ส่วนลดต่างๆ")
        lblEachOtherDiscount.Text = FrontUtil.POSLanguageFunction.GetLanguageText(16, 6, "ส่วนลดพิเศษ")
        lblSalePrice.Text = FrontUtil.POSLanguageFunction.GetLanguageText(16, 7, "ราคาขายจริง")

        grbEachProductOtherDiscount.Text = FrontUtil.POSLanguageFunction.GetLanguageText(16, 5, "ส่วนลดตัว ๆ")

        cmdOtherAmountDiscount.Text = FrontUtil.POSLanguageFunction.GetLanguageText(16, 15, "ลดเป็นราคา")
        cmdOtherPercentDiscount.Text = FrontUtil.POSLanguageFunction.GetLanguageText(16, 16, "ลดเป็น %")
        lblOtherAmountBaht.Text = FrontUtil.POSLanguageFunction.GetLanguageText(16, 9, "บาท")
        lblOtherPercent.Text = FrontUtil.POSLanguageFunction.GetLanguageText(16, 10, "%")
        cmdCalculateOtherDiscount.Text = FrontUtil.POSLanguageFunction.GetLanguageText(16, 29, "คำนวณส่วนลด")
        cmdClearDiscount.Text = FrontUtil.POSLanguageFunction.GetLanguageText(16, 30, "ล้างส่วนลด")
        cmdCancel.Text = FrontUtil.POSLanguageFunction.GetLanguageText(16, 11, "Close")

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
        cmdKeyPadPoint.Text = "."

        ' Header text built from the language text plus the edited line's product name.
        lblHeader.Text = FrontUtil.POSLanguageFunction.GetLanguageText(16, 31, "ส่วนลดพิเศษของ") & " " & _otherDiscountOrder.ProductName
        Me.Text = FrontUtil.POSLanguageFunction.GetLanguageText(16, 19, "ส่วนลดพิเศษ")
    End Sub

    ''' <summary>
    ''' Returns the form to no-mode: empties and disables both input boxes, disables calculate and
    ''' un-highlights both mode buttons.
    ''' </summary>
    Private Sub SetAllOtherDiscountControlForNotSelectDiscount()
        oDiscountMode = OtherDiscountMode.NoDiscount
        ClearOtherPercentAndAmountTextBox()
        txtOtherAmountDiscount.Enabled = False
        txtOtherPercentDiscount.Enabled = False
        cmdCalculateOtherDiscount.Enabled = False
        SetColorInXPButton(cmdOtherPercentDiscount, True)
        SetColorInXPButton(cmdOtherAmountDiscount, True)
    End Sub

    ''' <summary>
    ''' Resets to NoDiscount and then calculates. The Case Else branch turns that into writing a
    ''' zero discount when the line had one, and does nothing otherwise.
    ''' </summary>
    Private Sub cmdClearDiscount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClearDiscount.Click
        Call SetAllOtherDiscountControlForNotSelectDiscount()
        Call CheckValidDataAndCalculateOtherEachProductDiscount()
    End Sub
    Private Sub cmdCalculateOtherDiscount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCalculateOtherDiscount.Click
        Call CheckValidDataAndCalculateOtherEachProductDiscount()
    End Sub
    ''' <summary>
    ''' Only closes the form. Discounts already written stay written, and ChangeInDiscount tells the
    ''' caller about them.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

#Region "KeyPadPress"
    Private Sub cmdKeyPadOne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadOne.Click
        pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtTarget, "1")
    End Sub
    Private Sub cmdKeyPadTwo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadTwo.Click
        pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtTarget, "2")
    End Sub
    Private Sub cmdKeyPadThree_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadThree.Click
        pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtTarget, "3")
    End Sub
    Private Sub cmdKeyPadFour_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadFour.Click
        pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtTarget, "4")
    End Sub
    Private Sub cmdKeyPadFive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadFive.Click
        pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtTarget, "5")
    End Sub
    Private Sub cmdKeyPadSix_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadSix.Click
        pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtTarget, "6")
    End Sub
    Private Sub cmdKeyPadSeven_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadSeven.Click
        pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtTarget, "7")
    End Sub
    Private Sub cmdKeyPadEight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadEight.Click
        pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtTarget, "8")
    End Sub
    Private Sub cmdKeyPadNine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadNine.Click
        pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtTarget, "9")
    End Sub
    Private Sub cmdKeyPadZero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadZero.Click
        pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtTarget, "0")
    End Sub
    ''' <summary>
    ''' The extra True argument is passed only for the decimal point.
    ''' </summary>
    Private Sub cmdKeyPadPoint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadPoint.Click
        pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtTarget, ".", True)
    End Sub
    ''' <summary>
    ''' Removes the last character, so "12.5" becomes "12.". Both guards keep an empty box or a
    ''' missing target from reaching Mid with a negative length.
    ''' </summary>
    Private Sub cmdKeyPadBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadBack.Click
        If txtTarget IsNot Nothing AndAlso txtTarget.Text <> "" Then
            txtTarget.Text = Mid(txtTarget.Text, 1, Len(txtTarget.Text) - 1)
        End If
    End Sub
    Private Sub cmdKeyPadClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadClear.Click
        If txtTarget IsNot Nothing Then
            txtTarget.Text = ""
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Runs when the amount box gains focus and whenever the percent box's Enabled value changes.
    ''' It points the keypad at the sender and allows calculation.
    ''' </summary>
    Private Sub txtOtherDiscount_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles _
                                    txtOtherAmountDiscount.Enter, _
                                    txtOtherPercentDiscount.EnabledChanged

        txtTarget = sender
        cmdCalculateOtherDiscount.Enabled = True
    End Sub

    ''' <summary>
    ''' Filters physical keyboard input to digits, backspace and one decimal point, and treats
    ''' Return as the calculate button.
    ''' </summary>
    Private Sub txtOtherDiscount_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles _
                            txtOtherAmountDiscount.KeyPress, txtOtherPercentDiscount.KeyPress
        '8 is a backspace

        'Test for numeric input.
        Select Case e.KeyChar
            Case ChrW(Keys.Return)
                ' Return calculates only once a mode is chosen. In NoDiscount it does nothing.
                Select Case oDiscountMode
                    Case OtherDiscountMode.OtherPercent, OtherDiscountMode.OtherAmount
                        Call CheckValidDataAndCalculateOtherEachProductDiscount()
                End Select
            Case "0"c To "9"c
                ' The key pressed is numeric, so let it through.
            Case ChrW(Keys.Back)
                ' This key, though not a number, is one that we want the user to be able
                ' to use, so let it through.
            Case "."
                ' sender is used late-bound, so this relies on the sender being one of the two
                ' text boxes. Typing "." into "1.5" is dropped.
                If InStr(sender.Text, ".") > 0 Then
                    'There already is a decimal point. We can't add another, so we eat this key.
                    e.Handled = True
                End If

            Case Else
                ' The key is something besides a number or a decimal point, so we eat it.
                e.Handled = True
        End Select

    End Sub

    ''' <summary>
    ''' Switches to amount mode. Both boxes are emptied first, so a value typed in percent mode is
    ''' not carried over.
    ''' </summary>
    Private Sub cmdOtherAmountDiscount_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOtherAmountDiscount.Click
        Select Case oDiscountMode
            Case OtherDiscountMode.OtherPercent
            Case OtherDiscountMode.OtherAmount
            Case OtherDiscountMode.NoDiscount
        End Select
        Call ClearOtherPercentAndAmountTextBox()
        oDiscountMode = OtherDiscountMode.OtherAmount
        txtOtherPercentDiscount.Enabled = False
        txtOtherAmountDiscount.Enabled = True
        cmdCalculateOtherDiscount.Enabled = True

        Call SetColorInXPButton(cmdOtherPercentDiscount, True)
        Call SetColorInXPButton(cmdOtherAmountDiscount, False)
        ' Focusing the box also makes it the keypad target, through the Enter handler.
        txtOtherAmountDiscount.Select()
    End Sub

    ''' <summary>
    ''' Mirror of the amount button. Enabling the percent box fires its EnabledChanged handler,
    ''' which sets it as the keypad target.
    ''' </summary>
    Private Sub cmdOtherPercentDiscount_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOtherPercentDiscount.Click
        Select Case oDiscountMode
            Case OtherDiscountMode.OtherPercent
            Case OtherDiscountMode.NoDiscount
        End Select
        Call ClearOtherPercentAndAmountTextBox()
        oDiscountMode = OtherDiscountMode.OtherPercent
        txtOtherAmountDiscount.Enabled = False
        txtOtherPercentDiscount.Enabled = True
        cmdCalculateOtherDiscount.Enabled = True

        Call SetColorInXPButton(cmdOtherPercentDiscount, False)
        Call SetColorInXPButton(cmdOtherAmountDiscount, True)
        txtOtherPercentDiscount.Select()
    End Sub
#End Region

#Region "Calculate Discount"
    ''' <summary>
    ''' Reads the box for the current mode and validates it. It then routes flexible sets to the
    ''' flex method, or computes this line alone, persists the discount and updates the line and the
    ''' display.
    ''' </summary>
    Private Sub CheckValidDataAndCalculateOtherEachProductDiscount()
        'For Check Error
        Dim strMessage As String = ""
        Dim strDiscount As String

        Try
            ' strMessage names the current step, so the Catch below reports and logs where the
            ' failure happened. The flex method has no handler of its own, so its errors also land
            ' here.
            strMessage = "Get Discount Text"
            Select Case oDiscountMode
                Case OtherDiscountMode.OtherAmount
                    strDiscount = txtOtherAmountDiscount.Text
                Case OtherDiscountMode.OtherPercent
                    strDiscount = txtOtherPercentDiscount.Text
                Case Else
                    ' NoDiscount arrives here from the clear button. If a discount exists, "0"
                    ' runs the normal path with no matching mode, giving a discount of 0.
                    If _otherDiscountOrder.OtherDiscountPrice = 0 Then
                        Exit Sub
                    Else
                        strDiscount = "0"
                    End If
            End Select

            ' An empty box is ignored without any message.
            If Trim(strDiscount) = "" Then
                Exit Sub
            End If

            If IsNumeric(strDiscount) = False Then
                POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(FrontUtil.POSLanguageFunction.GetLanguageText(16, 22, "ส่วนลดที่ใส่ต้องเป็นตัวเลขเท่านั้น กรุณาใส่ส่วนลดใหม่"), _
                                                                                        FrontUtil.POSLanguageFunction.GetLanguageText(16, 21, "Invalid Data"), _
                                                                                        MessageBoxIcon.Error)

                ' Returns focus to the offending box so the user can retype.
                Select Case oDiscountMode
                    Case OtherDiscountMode.OtherAmount
                        txtOtherAmountDiscount.Select()
                    Case OtherDiscountMode.OtherPercent
                        txtOtherPercentDiscount.Select()
                End Select
                Exit Sub
            End If

            Dim eachOtherDiscount As Decimal = CDec(strDiscount)
            ' Only percent mode is capped. Amounts are limited only by the minimum price check
            ' further down.
            If eachOtherDiscount > 100 And (oDiscountMode = OtherDiscountMode.OtherPercent) Then
                POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(FrontUtil.POSLanguageFunction.GetLanguageText(16, 24, "ส่วนลดเปอร์เซ็นต้องน้อยกว่าหรือเท่ากับ 100 %"), _
                                                                                        FrontUtil.POSLanguageFunction.GetLanguageText(16, 21, "Invalid Data"), _
                                                                                        MessageBoxIcon.Error)
                Exit Sub
            End If

            ' Only FlexibleDrink and FlexibleSide take the split path. ChooseAMain is summed at
            ' load but is calculated here as a single line.
            If FrontUtil.clsUtilData.POSDisplayPriceAtProductSetParent = True Then
                strMessage = "Calculate Discount For Flex Discount"
                Select Case _otherDiscountOrder.ProductSetType
                    Case POSTypeClass.ProductSetType.FlexibleDrink, POSTypeClass.ProductSetType.FlexibleSide
                        Call CalculateEachOtherProductForFlexibleProductWithDisplayPriceAtParent(oDiscountMode, eachOtherDiscount)
                        Exit Sub
                End Select
            End If

            strMessage = "Calculate Discount and Sale Price"
            Dim eachProductOtherDiscount As Decimal
            Dim eachProductSalePrice As Decimal
            ' Amount mode stores the rate as 0. For example, TotalPrice 200 and AllDiscountPrice
            ' 50 with 30 entered gives a discount of 30 and a sale price of 120.
            Select Case oDiscountMode
                Case OtherDiscountMode.OtherAmount
                    eachProductOtherDiscount = eachOtherDiscount
                    eachOtherDiscount = 0
                Case OtherDiscountMode.OtherPercent
                    ' Percent applies to the price after earlier discounts: (200 - 50) * 10 / 100
                    ' = 15, so the sale price is 135. In NoDiscount neither case runs and the
                    ' discount stays 0.
                    eachProductOtherDiscount = ((_otherDiscountOrder.TotalPrice - _otherDiscountOrder.AllDiscountPrice) * eachOtherDiscount) / 100
            End Select
            eachProductSalePrice = _otherDiscountOrder.TotalPrice - _otherDiscountOrder.AllDiscountPrice - eachProductOtherDiscount

            'Check กับ Minimum Price Ex น้ำพริกในปั๊ม ไม่สามารถลดได้ เพราะห้ามขายต่ำกว่า Gross Cost 
            If eachProductSalePrice < _otherDiscountOrder.MinimumPrice Then
                ' The minimum check uses the price before rounding. strDiscount is reused here to
                ' hold the message text.
                strDiscount = FrontUtil.POSLanguageFunction.GetLanguageText(16, 25, "ราคาที่ได้หลังจากใส่ส่วนลดพิเศษแล้วมีค่าน้อยกว่าราคาต่ำสุดที่สินค้าสามารถลดได้ซึ่งคือ") & " " & Format(_otherDiscountOrder.MinimumPrice, FrontUtil.clsUtilData.StringFormat_Price) & " " & FrontUtil.POSLanguageFunction.GetLanguageText(16, 26, "บาท") & vbLf & FrontUtil.POSLanguageFunction.GetLanguageText(16, 27, "กรุณาใส่ราคาส่วนลดพิเศษใหม่ด้วย")
                POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(strDiscount, "Invlaid Data", MessageBoxIcon.Error)
                Exit Sub
            End If

            ' Rounding happens after the minimum check, so the stored sale price is the rounded
            ' figure.
            eachProductSalePrice = pRoMiSeUtil.pRoMiSeUtil.RoundingPrice(eachProductSalePrice, FrontUtil.clsUtilData.POSEachDiscountRoundType, POSTypeClass.RoundTo.Baht, FrontUtil.clsUtilData.POSNoDigitForRoundingDecimal)

            ' The delete always runs before the conditional insert, so clearing a discount ends
            ' with the delete alone.
            POSDiscountMySQL.DeleteOrderDetailPriceOtherDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TransactionID, _transDetail.ComputerID, CStr(_otherDiscountOrder.OrderID))
            'Check Amount Before Insert Price
            If eachProductOtherDiscount <> 0 Or eachOtherDiscount <> 0 Then
                POSDiscountMySQL.InsertOrderDetailPriceOtherDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TransactionID, _transDetail.ComputerID, _otherDiscountOrder.OrderID, eachProductOtherDiscount, eachOtherDiscount)
            End If

            ' The line's discount and sale price are updated even when both are the cleared
            ' values.
            POSDiscountMySQL.UpdateEachProductOtherDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TransactionID, _transDetail.ComputerID, _otherDiscountOrder.OrderID, eachProductOtherDiscount, eachProductSalePrice)

            ' Keeps the in-memory line matching what was written, so reopening the form restores
            ' the same mode and values.
            _otherDiscountOrder.OtherDiscountPrice = eachProductOtherDiscount
            _otherDiscountOrder.EachOtherDiscount = eachOtherDiscount
            If oDiscountMode = OtherDiscountMode.OtherPercent Then
                _otherDiscountOrder.IsEachOtherPercent = 1
            Else
                _otherDiscountOrder.IsEachOtherPercent = 0
            End If
            _otherDiscountOrder.SalePrice = eachProductSalePrice
            txtEachOtherDiscount.Text = Format(_otherDiscountOrder.OtherDiscountPrice, FrontUtil.clsUtilData.StringFormat_Price)
            txtSalePrice.Text = Format(_otherDiscountOrder.SalePrice, FrontUtil.clsUtilData.StringFormat_Price)
            ' Set only after every write succeeds. The validation exits and the Catch leave it
            ' unchanged.
            _changeInDiscount = True

        Catch ex As Exception
            strMessage += " : " & ex.ToString
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(strMessage, "Error", MessageBoxIcon.Error)
            POSDBSQLFront.POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, strMessage)
        End Try
    End Sub
    ''' <summary>
    ''' Treats a flexible set as one price. It checks the combined net price after discount against
    ''' the summed minimums, then spreads the discount over the parent and its linked priced
    ''' children that allow discount, writing each line.
    ''' </summary>
    Private Sub CalculateEachOtherProductForFlexibleProductWithDisplayPriceAtParent(ByVal selDiscountType As OtherDiscountMode, ByVal eachOtherDiscount As Decimal)
        ' Index list of lines to update. It starts with the edited parent and grows by one for
        ' each qualifying child.
        Dim indexForEachOtherDiscount(0) As Integer
        indexForEachOtherDiscount(0) = _editOtherDiscountIndex
        Dim totalPrice As Decimal, otherDiscountPrice As Decimal
        Dim salePrice As Decimal, allDiscountPrice As Decimal, eDiscount As Decimal
        ' Despite its name, allDiscountPrice holds the running net price (total minus earlier
        ' discounts), then the net price after this discount, and later the summed sale prices.
        allDiscountPrice = _otherDiscountOrder.TotalPrice - _otherDiscountOrder.AllDiscountPrice
        Dim minimumParentPriceForFlexProduct As Decimal = _otherDiscountOrder.MinimumPrice

        Dim otherDetailForFlex As OtherDiscountOrder_Data
        Dim i As Integer
        'For Check after update ว่าผ่านหรือไม่
        Dim eachOtherDiscountForEachFlexProduct As Decimal
        ' Comma-separated OrderIDs of the parent and the qualifying children, used for one delete
        ' call covering them all.
        Dim stringMessage As String = _otherDiscountOrder.OrderID & ", "
        Dim strMessage As String

        'Add Index
        For i = 0 To _otherDiscountOrderList.Count - 1
            otherDetailForFlex = _otherDiscountOrderList.Item(i)
            ' Unlike the load summation, children with DiscountAllow other than 1 are left out, so
            ' they are neither checked nor changed.
            If otherDetailForFlex.OrderLinkID = _otherDiscountOrder.OrderID And _
                otherDetailForFlex.IsFlexProductWithPrice = True And otherDetailForFlex.DiscountAllow = 1 Then

                ' ReDim Preserve grows the array by one slot and keeps the existing indexes, and
                ' the new index goes into the last slot.
                ReDim Preserve indexForEachOtherDiscount(indexForEachOtherDiscount.Length)
                indexForEachOtherDiscount(indexForEachOtherDiscount.Length - 1) = i
                allDiscountPrice += otherDetailForFlex.TotalPrice - otherDetailForFlex.AllDiscountPrice
                minimumParentPriceForFlexProduct += otherDetailForFlex.MinimumPrice
                stringMessage += otherDetailForFlex.OrderID & ", "
            End If
        Next

        Select Case selDiscountType
            Case OtherDiscountMode.OtherAmount
                allDiscountPrice -= eachOtherDiscount
            Case OtherDiscountMode.OtherPercent
                ' For example, a combined net of 140 at 10 percent drops to 126, and an amount of
                ' 120 drops it to 20.
                allDiscountPrice -= (allDiscountPrice * eachOtherDiscount) / 100
        End Select

        'Check กับ Minimum Price Ex น้ำพริกในปั๊ม ไม่สามารถลดได้ เพราะห้ามขายต่ำกว่า Gross Cost 
        If allDiscountPrice < minimumParentPriceForFlexProduct Then
            strMessage = FrontUtil.POSLanguageFunction.GetLanguageText(16, 25, "ราคาที่ได้หลังจากใส่ส่วนลดพิเศษแล้วมีค่าน้อยกว่าราคาต่ำสุดที่สินค้าสามารถลดได้ซึ่งคือ") & " " & Format(minimumParentPriceForFlexProduct, FrontUtil.clsUtilData.StringFormat_Price) & " " & FrontUtil.POSLanguageFunction.GetLanguageText(16, 26, "บาท") & vbLf & FrontUtil.POSLanguageFunction.GetLanguageText(16, 27, "กรุณาใส่ราคาส่วนลดพิเศษใหม่ด้วย")
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(strMessage, "Invlaid Data", MessageBoxIcon.Error)
            Exit Sub
        Else
            eachOtherDiscountForEachFlexProduct = eachOtherDiscount
            otherDiscountPrice = 0
            allDiscountPrice = 0
            If stringMessage <> "" Then
                ' Trims the trailing ", ", so "5, 7, " becomes "5, 7".
                stringMessage = Mid(stringMessage, 1, Len(stringMessage) - 2)
                POSDiscountMySQL.DeleteOrderDetailPriceOtherDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TransactionID, _transDetail.ComputerID, stringMessage)
            End If

            ' eDiscount and eachDiscount are declared outside the loop. In NoDiscount no case
            ' assigns them, so they stay 0 and each line gets its net price back.
            Dim eachDiscount As Decimal
            For i = 0 To indexForEachOtherDiscount.Length - 1
                otherDetailForFlex = CType(_otherDiscountOrderList.Item(indexForEachOtherDiscount(i)), OtherDiscountOrder_Data)
                totalPrice = otherDetailForFlex.TotalPrice - otherDetailForFlex.AllDiscountPrice
                Select Case selDiscountType
                    Case OtherDiscountMode.OtherAmount
                        ' Amount mode fills lines in index order, parent first. With 120 spread
                        ' over a parent at net 100 and a child at 40, the parent takes 100,
                        ' leaving 20, and the child takes 20.
                        If totalPrice > eachOtherDiscountForEachFlexProduct Then
                            eDiscount = eachOtherDiscountForEachFlexProduct
                            eachOtherDiscountForEachFlexProduct = 0
                        Else
                            eDiscount = totalPrice
                            eachOtherDiscountForEachFlexProduct = eachOtherDiscountForEachFlexProduct - totalPrice
                        End If
                        eachDiscount = 0
                    Case OtherDiscountMode.OtherPercent
                        ' Percent mode applies the same rate to each line's own net price.
                        eachDiscount = eachOtherDiscount
                        eDiscount = (totalPrice * eachDiscount) / 100
                End Select
                salePrice = totalPrice - eDiscount
                ' Each line is rounded on its own, so the displayed set sale price is the sum of
                ' rounded figures.
                salePrice = pRoMiSeUtil.pRoMiSeUtil.RoundingPrice(salePrice, FrontUtil.clsUtilData.POSEachDiscountRoundType, POSTypeClass.RoundTo.Baht, FrontUtil.clsUtilData.POSNoDigitForRoundingDecimal)

                'Query change order 1 row
                If eDiscount <> 0 Then
                    POSDiscountMySQL.InsertOrderDetailPriceOtherDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TransactionID, _transDetail.ComputerID, _
                        otherDetailForFlex.OrderID, eDiscount, eachDiscount)

                End If

                POSDiscountMySQL.UpdateEachProductOtherDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TransactionID, _transDetail.ComputerID, _
                        otherDetailForFlex.OrderID, eDiscount, salePrice)

                otherDetailForFlex.OtherDiscountPrice = eDiscount
                ' Amount mode stores the line's own discount share as EachOtherDiscount. The
                ' single-line path stores 0 in that case.
                If oDiscountMode = OtherDiscountMode.OtherPercent Then
                    otherDetailForFlex.IsEachOtherPercent = 1
                    otherDetailForFlex.EachOtherDiscount = eachDiscount
                Else
                    otherDetailForFlex.IsEachOtherPercent = 0
                    otherDetailForFlex.EachOtherDiscount = eDiscount
                End If
                otherDetailForFlex.SalePrice = salePrice
                ' Running totals for the display below. allDiscountPrice now sums the sale prices.
                otherDiscountPrice = otherDiscountPrice + eDiscount
                allDiscountPrice = allDiscountPrice + salePrice

            Next
        End If
        txtEachOtherDiscount.Text = Format(otherDiscountPrice, FrontUtil.clsUtilData.StringFormat_Price)
        txtSalePrice.Text = Format(allDiscountPrice, FrontUtil.clsUtilData.StringFormat_Price)
        ' Also set when the minimum check fails: that path exits before reaching here, so it stays
        ' unchanged.
        _changeInDiscount = True
    End Sub

#End Region
End Class
