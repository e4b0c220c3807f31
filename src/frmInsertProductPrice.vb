''' <summary>
''' Collects a single value through an on-screen keypad or the keyboard: a product price, voucher
''' amount, coupon count, reference number or e-voucher number, chosen by the DisplayInsertFor mode
''' given to the constructor. The constructor sets the texts and sizes the form, Load seeds the text
''' box for the mode, the keypad buttons write into txtTarget, and KeyPress filters typed
''' characters. SubmitButtonProcess checks the input against _maxAmount, which is an upper bound in
''' the numeric modes and an exact length in the reference modes, then stores _productPrice or
''' _referenceNo and closes. Cancel stores -1 and an empty reference, and the Closing handler keeps
''' the numeric modes open while _productPrice is still zero.
''' </summary>
Friend Class frmInsertProductPrice
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Base sizes before screen-resolution scaling; the constructor combines the 345 width with the
    ''' 368 touch-screen height.
    ''' </summary>
    Private Const FORM_WIDTH_WITHOUTTOUCHSCREEN As Integer = 345
    Private Const FORM_HEIGHT_WITHOUTTOUCHSCREEN As Integer = 160
    Private Const FORM_WIDTH_WITHTOUCHSCREEN As Integer = 345
    Private Const FORM_HEIGHT_WITHTOUCHSCREEN As Integer = 368

    ''' <summary>
    ''' The box that keypad buttons edit; Load and txtPrice.Enter both point it at txtPrice.
    ''' </summary>
    Private txtTarget As TextBox
    Private clsVariable As ClassGlobalVariable                      'delare class variable

    ''' <summary>
    ''' The mode drives the label texts, the initial text, which characters are accepted, the
    ''' meaning of _maxAmount and which result field is filled.
    ''' </summary>
    Friend Enum DisplayInsertFor As Integer
        ForProductPrice = 0
        ForVoucherAmount = 1
        ForReferenceNo = 2
        ForNumberOfCouponVoucher = 3
        ForEVoucherNumber = 4
    End Enum

    Private _referenceNo As String
    Private _productPrice As Decimal
    ''' <summary>
    ''' Upper bound on the amount in the price, voucher and coupon modes; the required character
    ''' count in the reference and e-voucher modes; zero turns the check off.
    ''' </summary>
    Private _maxAmount As Decimal
    Private _displayFor As DisplayInsertFor
    ''' <summary>
    ''' Holds the trimmed input after a reference or e-voucher submit, and is empty in every other
    ''' outcome.
    ''' </summary>
    Public ReadOnly Property ReferenceNo() As String
        Get
            Return _referenceNo
        End Get
    End Property

    ''' <summary>
    ''' Holds the validated amount in the numeric modes, 0 after a reference submit and -1 after
    ''' Cancel, so callers can tell a cancel from a value.
    ''' </summary>
    Public ReadOnly Property ProductPrice() As Decimal
        Get
            Return _productPrice
        End Get
    End Property

    Public Sub New(ByVal clsGlobalVariable As ClassGlobalVariable, ByVal displayFor As DisplayInsertFor, ByVal headerText As String, ByVal maximumAmount As Decimal)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        clsVariable = clsGlobalVariable
        ' Must be set before SetControlPropertyInForm, because SetTextInControl picks its texts by
        ' this mode.
        _displayFor = displayFor
        SetControlPropertyInForm()
        Dim formSize As New Size(FORM_WIDTH_WITHOUTTOUCHSCREEN, FORM_HEIGHT_WITHTOUCHSCREEN)
        pnlNumberKeyPad.Visible = True

        ' Only the keypad's own OK and Cancel stay visible; they share handlers with these hidden
        ' buttons.
        xcmdOk.Visible = False
        xcmdCancel.Visible = False
        pnlNumberKeyPad.BringToFront()

        Me.Size = clsAdjustFormAndControl.AdjustForm.AdjustSizeByScreenResolution(formSize)
        clsAdjustFormAndControl.AdjustForm.AdjustControlByScreenResolution(Me)
        clsAdjustFormAndControl.AdjustForm.AdjustControlByScreenResolution(Me.pnlNumberKeyPad)

        ' A non-empty header replaces the localized title and label that SetTextInControl has just
        ' set.
        If Not headerText = "" Then
            Me.Text = headerText
            lblHeader.Text = headerText
        End If

        _maxAmount = maximumAmount
        ' Only price mode gets a default cap, 100000000, when given 0; other modes with 0 skip the
        ' limit or length check.
        If displayFor = DisplayInsertFor.ForProductPrice And _maxAmount = 0 Then
            _maxAmount = New Decimal(100000000L)

        End If
    End Sub

    Private Sub xcmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdOk.Click, xcmdKeyPadOK.Click
        Call SubmitButtonProcess()
    End Sub

    Private Sub SubmitButtonProcess()

        ' A blank or all-space entry is ignored and the form stays open.
        If Trim(txtPrice.Text) = "" Then
            Exit Sub
        End If

        Select Case _displayFor
            Case DisplayInsertFor.ForProductPrice, DisplayInsertFor.ForVoucherAmount, DisplayInsertFor.ForNumberOfCouponVoucher
                ' Checked first so that Convert.ToDecimal below never sees non-numeric text.
                If Not IsNumeric(txtPrice.Text) Then
                    POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(FrontUtil.POSLanguageFunction.GetLanguageText(8, 23, "ข้อมูลที่ป้อนต้องเป็นชนิดตัวเลขเท่านั้น"), FrontUtil.POSLanguageFunction.GetLanguageText(8, 5, "เกิดข้อผิดพลาด"), MessageBoxIcon.Exclamation)
                    ' Selecting the whole entry lets the next keypad digit, written through
                    ' SelectedText, replace it.
                    txtPrice.SelectionStart = 0
                    txtPrice.SelectionLength = Len(txtPrice.Text)
                    txtPrice.Select()
                    Exit Sub
                End If

                Dim curPrice As Decimal = Convert.ToDecimal(txtPrice.Text)

                ' With a maximum of 500, entering 750 shows the message with 500 in the amount
                ' format and leaves the form open; entering 500 passes.
                If curPrice > _maxAmount And _maxAmount > 0 Then
                    POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(FrontUtil.POSLanguageFunction.GetLanguageText(8, 27, "จำนวนที่ป้อนเกินจำนวนที่กำหนดคือ") & _
                                                                                           " " & Format(_maxAmount, FrontUtil.clsUtilData.StringFormat_Amount), _
                                                                                           FrontUtil.POSLanguageFunction.GetLanguageText(8, 5, "เกิดข้อผิดพลาด"), MessageBoxIcon.Exclamation)
                    txtPrice.SelectionStart = 0
                    txtPrice.SelectionLength = Len(txtPrice.Text)
                    txtPrice.Select()
                    Exit Sub
                End If

                ' A price of 0 passes here, but the Closing handler still cancels the close.
                _productPrice = curPrice
                _referenceNo = ""
            Case DisplayInsertFor.ForReferenceNo, DisplayInsertFor.ForEVoucherNumber
                ' With a maximum of 13 in e-voucher mode, "12345" is rejected and the message
                ' reports 13 digits; the length is taken before trimming.
                If Not (Len(txtPrice.Text) = _maxAmount) And _maxAmount > 0 Then
                    Dim msg As String = FrontUtil.POSLanguageFunction.GetLanguageText(8, 30, "รหัสอ้างอิงต้องมี") & " " & Convert.ToInt32(_maxAmount) & " " & FrontUtil.POSLanguageFunction.GetLanguageText(8, 31, "หลัก")
                    POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(msg, FrontUtil.POSLanguageFunction.GetLanguageText(8, 5, "เกิดข้อผิดพลาด"), MessageBoxIcon.Exclamation)
                    txtPrice.SelectionStart = 0
                    txtPrice.SelectionLength = Len(txtPrice.Text)
                    txtPrice.Select()
                    Exit Sub
                End If

                ' Nothing is 0 for a Decimal; the Closing handler skips its zero check in these
                ' modes.
                _productPrice = Nothing
                _referenceNo = Trim(txtPrice.Text)
        End Select

        ' Raises Closing, which may still cancel the close in the numeric modes.
        Me.Close()
    End Sub

    Private Sub txtPrice_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPrice.Enter
        txtTarget = txtPrice
    End Sub

    Private Sub txtPrice_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPrice.KeyPress

        Dim KeyAscii As Integer = Convert.ToInt32(e.KeyChar)
        Select Case KeyAscii
            ' Enter submits only non-empty text; SubmitButtonProcess ignores text that is only
            ' spaces.
            Case 13
                If Not txtPrice.Text = "" Then
                    Call SubmitButtonProcess()
                End If
            ' Digits and backspace (8) pass through in every mode because these cases leave
            ' e.Handled unset.
            Case Asc("0") To Asc("9")
            Case 8
            Case Asc(".")    ' "." 
                ' Only ForReferenceNo is exempt here, so the e-voucher mode still accepts one
                ' point from the keyboard. Coupon mode takes whole counts only.
                If _displayFor = DisplayInsertFor.ForNumberOfCouponVoucher Then
                    e.Handled = True
                ElseIf Not _displayFor = DisplayInsertFor.ForReferenceNo Then
                    If InStr(txtPrice.Text, ".") > 0 Then
                        e.Handled = True
                    End If
                End If
            ' Letters and other characters are rejected except in reference-number mode, which
            ' takes any text.
            Case Else

                If _displayFor <> DisplayInsertFor.ForReferenceNo Then
                    e.Handled = True
                End If

        End Select
    End Sub

    ''' <summary>
    ''' Clears both results each time the form loads, so a reused form does not return an old value.
    ''' </summary>
    Private Sub frmInsertProductPrice_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        txtPrice.Select()
        _productPrice = Nothing
        _referenceNo = ""
        xcmdPoint.Visible = True
        Select Case _displayFor
            Case DisplayInsertFor.ForProductPrice
                txtPrice.Text = "0"
                ' Price mode uses the cap as the text length limit; with the default cap that is
                ' 100000000 characters.
                txtPrice.MaxLength = Convert.ToInt32(_maxAmount)
            Case DisplayInsertFor.ForVoucherAmount
                txtPrice.Text = ""
                xcmdPoint.Visible = False
            Case DisplayInsertFor.ForNumberOfCouponVoucher
                txtPrice.Text = "1"
                xcmdPoint.Visible = False
            ' The length limit stops the keyboard from typing past the required count, and the
            ' submit check enforces the exact count.
            Case DisplayInsertFor.ForReferenceNo, DisplayInsertFor.ForEVoucherNumber
                txtPrice.Text = ""
                If _maxAmount > 0 Then
                    txtPrice.MaxLength = Convert.ToInt32(_maxAmount)
                End If
                xcmdPoint.Visible = False
        End Select

        ' Seeds txtTarget so keypad clicks work before txtPrice raises Enter.
        txtTarget = txtPrice

    End Sub

    Private Sub frmInsertProductPrice_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Select Case _displayFor
            Case DisplayInsertFor.ForReferenceNo, DisplayInsertFor.ForEVoucherNumber
            Case Else
                ' Decimal Nothing equals 0, so in the numeric modes any close, including the
                ' window's close box, is blocked until a non-zero value is submitted or Cancel
                ' sets -1.
                If _productPrice = Nothing Then
                    e.Cancel = True
                    Exit Sub
                End If
        End Select
    End Sub

    Private Sub xcmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdCancel.Click, xcmdKeyPadCancel.Click
        ' -1 marks a cancel and also gets past the zero check in the Closing handler.
        _productPrice = -1
        _referenceNo = ""
        Me.Close()

    End Sub

    Private Sub SetControlPropertyInForm()

        Call SetTextInControl()
        Call SetFontInControl()

    End Sub

    Private Sub SetFontInControl()

    End Sub

    ''' <summary>
    ''' Each mode gets its own localized label and title; the keypad captions are the same in all
    ''' modes.
    ''' </summary>
    Private Sub SetTextInControl()
        Select Case _displayFor
            Case DisplayInsertFor.ForProductPrice
                lblHeader.Text = FrontUtil.POSLanguageFunction.GetLanguageText(8, 21, "กรุณาใส่ราคาของสินค้าด้วย")
                Me.Text = FrontUtil.POSLanguageFunction.GetLanguageText(8, 21, "กรุณาใส่ราคาสินค้า")
            Case DisplayInsertFor.ForVoucherAmount
                lblHeader.Text = FrontUtil.POSLanguageFunction.GetLanguageText(8, 19, "กรุณาใส่มูลค่าของ voucher ด้วย")
                Me.Text = FrontUtil.POSLanguageFunction.GetLanguageText(8, 20, "กรุณาใส่มูลค่าของ voucher ด้วย")
            Case DisplayInsertFor.ForNumberOfCouponVoucher
                lblHeader.Text = FrontUtil.POSLanguageFunction.GetLanguageText(8, 26, "กรุณาใส่จำนวนที่ต้องการด้วย")
                Me.Text = FrontUtil.POSLanguageFunction.GetLanguageText(8, 26, "กรุณาใส่จำนวนที่ต้องการด้วย")
            Case DisplayInsertFor.ForReferenceNo
                lblHeader.Text = FrontUtil.POSLanguageFunction.GetLanguageText(8, 25, "กรุณาใส่หมายเลขอ้างอิงด้วย")
                Me.Text = FrontUtil.POSLanguageFunction.GetLanguageText(8, 25, "กรุณาใส่หมายเลขอ้างอิงด้วย")
            Case DisplayInsertFor.ForEVoucherNumber
                lblHeader.Text = FrontUtil.POSLanguageFunction.GetLanguageText(8, 28, "กรุณาใส่หมายเลข E Voucher")
                Me.Text = FrontUtil.POSLanguageFunction.GetLanguageText(8, 28, "กรุณาใส่หมายเลข E Voucher")
        End Select

        xcmdOk.Text = FrontUtil.POSLanguageFunction.GetLanguageText(8, 1, "ตกลง")
        xcmdCancel.Text = FrontUtil.POSLanguageFunction.GetLanguageText(8, 2, "ยกเลิก")
        xcmdZero.Text = "0"
        xcmdOne.Text = "1"
        xcmdTwo.Text = "2"
        xcmdThree.Text = "3"
        xcmdFour.Text = "4"
        xcmdFive.Text = "5"
        xcmdSix.Text = "6"
        xcmdSeven.Text = "7"
        xcmdEight.Text = "8"
        xcmdNine.Text = "9"
        xcmdPoint.Text = "."
        xcmdKeyPadBack.Text = "<<"
        xcmdKeyPadClear.Text = "C"
        xcmdKeyPadOK.Text = FrontUtil.POSLanguageFunction.GetLanguageText(8, 1, "Ok")
        xcmdKeyPadCancel.Text = FrontUtil.POSLanguageFunction.GetLanguageText(8, 2, "ยกเลิก")

    End Sub

    ''' <summary>
    ''' Keypad digits replace the selection at the caret and do not go through the KeyPress filter.
    ''' </summary>
    Private Sub xcmdOne_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdOne.Click
        txtTarget.SelectedText = "1"
    End Sub

    Private Sub xcmdTwo_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdTwo.Click
        txtTarget.SelectedText = "2"
    End Sub


    Private Sub xcmdThree_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdThree.Click
        txtTarget.SelectedText = "3"
    End Sub

    Private Sub xcmdFour_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdFour.Click
        txtTarget.SelectedText = "4"
    End Sub

    Private Sub xcmdFive_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdFive.Click
        txtTarget.SelectedText = "5"
    End Sub

    Private Sub xcmdSix_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdSix.Click
        txtTarget.SelectedText = "6"
    End Sub

    Private Sub xcmdSeven_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdSeven.Click
        txtTarget.SelectedText = "7"
    End Sub

    Private Sub xcmdEight_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdEight.Click
        txtTarget.SelectedText = "8"
    End Sub

    Private Sub xcmdNine_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdNine.Click
        txtTarget.SelectedText = "9"
    End Sub

    Private Sub xcmdZero_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdZero.Click
        txtTarget.SelectedText = "0"
    End Sub


    Private Sub xcmdPoint_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdPoint.Click
        Select Case _displayFor
            ' These modes insert a point with no duplicate check; Load hides the point button in
            ' them.
            Case DisplayInsertFor.ForReferenceNo, DisplayInsertFor.ForNumberOfCouponVoucher, DisplayInsertFor.ForEVoucherNumber
            Case Else
                'ตรวจสอบว่ามีจุดในตัวแปรถ้ามีแล้วไม่ให้ใส่เพิ่ม
                If InStr(txtTarget.Text, ".") > 0 Then Exit Sub
        End Select
        txtTarget.SelectedText = "."
    End Sub

    Private Sub xcmdKeyPadClear_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdKeyPadClear.Click
        ' Clears the whole entry regardless of the selection.
        txtTarget.Text = ""

    End Sub

    Private Sub xcmdKeyPadBack_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdKeyPadBack.Click
        ' Removes the last character whatever the caret position; empty text is left as it is.
        If txtTarget.Text <> "" Then txtTarget.Text = Mid(txtTarget.Text, 1, Len(txtTarget.Text) - 1)
    End Sub


    Private Sub txtPrice_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPrice.TextChanged
        Select Case _displayFor
            ' Reference, coupon and e-voucher entries are never reformatted; only numeric price or
            ' voucher text goes to FormatTextBoxForInsertAmount.
            Case DisplayInsertFor.ForReferenceNo, DisplayInsertFor.ForNumberOfCouponVoucher, DisplayInsertFor.ForEVoucherNumber
            Case Else
                If IsNumeric(txtPrice.Text) Then
                    FrontUtil.clsUtilData.FormatTextBoxForInsertAmount(txtPrice)
                End If
        End Select

    End Sub
End Class
