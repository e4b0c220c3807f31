' Lets the cashier attach coupon, voucher or e-voucher numbers to an open transaction, remove or
' re-edit the ones already attached, and see how each order's price is split between discounts.
' The constructor stores the transaction and the discount type, and that type decides the
' captions, the input layout, which entries are listed and which insert routine runs. On load, and
' after each insert, LoadCurrentCouponVoucherDiscount rebuilds cvNumberList and the rows of
' xptEditCouponVoucher in the same order from the transaction's coupon and voucher lists. Each
' insert, delete or edit goes through CalculateDiscountModule and then through
' CalculateCouponVoucherPromotionDetail, which recalculates the discount and redraws the order
' listview. txtTarget records which text box the on-screen keypad types into.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Math
Imports POSMySQL.POSControl
Imports clsAdjustFormAndControl
Imports pRoMiSeUtil
Imports FrontUtil
Imports FrontUtil.clsUtilData
Imports POSTypeClass

Friend Class frmCouponVoucherDiscount
    ''' <summary>
    ''' Fixed at construction. It decides the captions, whether there is a second number box, which
    ''' insert routine runs, which coupon or voucher entries are listed, and how the coupon discount
    ''' column is filled.
    ''' </summary>
    Private _discountType As DiscountType
    ''' <summary>
    ''' The transaction being edited. This form changes its coupon and voucher lists and its
    ''' TransactionSummary in place.
    ''' </summary>
    Private _transDetail As Data_TransactionDetail
    ''' <summary>
    ''' Returns the same transaction object the caller passed in, so the caller can read the
    ''' discounts after the dialog closes.
    ''' </summary>
    Public ReadOnly Property TransactionDetail() As Data_TransactionDetail
        Get
            Return _transDetail
        End Get
    End Property
    ''' <summary>
    ''' _discountType is assigned before SetTextInControl runs, because every caption choice in
    ''' SetTextInControl reads it.
    ''' </summary>
    Public Sub New(ByVal clsGlobalVariable As ClassGlobalVariable, ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal discountType As POSTypeClass.DiscountType)
        InitializeComponent()
        clsVariable = clsGlobalVariable
        Me.BackColor = Color.Lavender

        With Me
            ' Scales the design size of FORM_WIDTH by FORM_HEIGHT (955 by 700) to the current
            ' screen before the controls and listview columns are scaled.
            .Size = AdjustForm.AdjustSizeByScreenResolution(New Size(FORM_WIDTH, FORM_HEIGHT))
        End With
        AdjustForm.AdjustControlByScreenResolution(Me)
        AdjustForm.AdjustColumnInListviewByScreenResolution(lvwDisplayOrderDetail)

        _discountType = discountType
        _transDetail = transDetail
        SetTextInControl()
        ' For Redeemvoucher the coupon discount column is hidden by setting its width to zero.
        ' DisplayOrderDetailAndDiscountInListview adds CouponDiscount into the other-discount
        ' column for this type and leaves the coupon column text empty.
        If _discountType = POSTypeClass.DiscountType.Redeemvoucher Then
            chdCVDiscountPrice.Width = 0
        End If
    End Sub

    ''' <summary>
    ''' Supplies POSDBUtil and POSConn to every database and module call made from this form.
    ''' </summary>
    Dim clsVariable As ClassGlobalVariable
    ''' <summary>
    ''' The text box that the keypad buttons write into. Load sets it to the header box, and the
    ''' Enter events of the two boxes switch it, so it always points at the box that last had focus.
    ''' </summary>
    Dim txtTarget As TextBox
    Private Const FORM_WIDTH As Integer = 955
    Private Const FORM_HEIGHT As Integer = 700

    ''' <summary>
    ''' Column indexes of a row in xptEditCouponVoucher. They follow the order of cells added by
    ''' InsertCouponVoucherIntoTableListview: a blank cell, the number, the delete button and the
    ''' edit button. The cell-click handler compares e.Column against these values.
    ''' </summary>
    Private Const POS_COUPONVOUCHERNUMBER As Integer = 1
    Private Const POS_DELETECOUPONVOUCHER As Integer = 2
    Private Const POS_EDITMANUALSELECTPROMOTION As Integer = 3

    ''' <summary>
    ''' Sub-item positions in lvwDisplayOrderDetail. They follow the order in which
    ''' InsertDataIntoListview adds sub-items after the empty item text at index 0.
    ''' </summary>
    Private Const POS_ORDERNAME As Integer = 1
    Private Const POS_AMOUNT As Integer = 2
    Private Const POS_TOTALPRICE As Integer = 3
    Private Const POS_OTHERDISCOUNT As Integer = 4
    Private Const POS_COUPONVOUCHERDISCOUNT As Integer = 5
    Private Const POS_SALEPRICE As Integer = 6
    Private Const POS_ORDERID As Integer = 7

    ''' <summary>
    ''' Width given to both the delete column and the edit-promotion column each time the table
    ''' appearance is checked.
    ''' </summary>
    Private Const DEFAULT_LEN_DELETEBUTTON As Integer = 80

    ''' <summary>
    ''' Codes that mark whether a listed entry lives in CouponDetailList (4) or VoucherDetailList
    ''' (5). They are also compared with the retDiscountType that the combined retrieval functions
    ''' return.
    ''' </summary>
    Private Const CV_TYPE_COUPON As Integer = 4
    Private Const CV_TYPE_VOUCHER As Integer = 5
    ''' <summary>
    ''' One record per row of xptEditCouponVoucher. It lets a clicked row be traced back to its
    ''' number and to the transaction list that holds it.
    ''' </summary>
    Private Class CouponVoucherNumberData
        Public CouponVoucherNo As String
        Public DiscountType As Integer
        ''' <summary>
        ''' A value of 1 gives the row an "edit" button, and it is the only value for which
        ''' EditManualSelectPromotionForCouponVoucher goes on.
        ''' </summary>
        Public IsManualSelectPromotion As Integer
        ''' <summary>
        ''' Factory that fills all three fields in one call, used while the table is being rebuilt.
        ''' </summary>
        Public Shared Function NewCouponVoucherNumber(ByVal cvNo As String, ByVal cvDiscountType As Integer, ByVal manualSelectPromotion As Integer) As CouponVoucherNumberData
            Dim cvNumberData As New CouponVoucherNumberData
            cvNumberData.CouponVoucherNo = cvNo
            cvNumberData.DiscountType = cvDiscountType
            cvNumberData.IsManualSelectPromotion = manualSelectPromotion
            Return cvNumberData
        End Function
    End Class
    ''' <summary>
    ''' Kept parallel to xptEditCouponVoucher.TableModel.Rows: index i in both describes the same
    ''' entry. Load creates it, LoadCurrentCouponVoucherDiscount rebuilds both together, and
    ''' DeleteCouponVoucher removes from both at the same index.
    ''' </summary>
    Private cvNumberList As List(Of CouponVoucherNumberData)
    ''' <summary>
    ''' When input arrives as a single string (e-voucher, or a barcode when
    ''' InputCouponVoucherReadFromBarCode is set), the header box is widened over the space of the
    ''' hidden number box. For example, number box Left 300 and Width 200 with panel Left 20 gives a
    ''' width of 480. The hidden number box also makes Enter in the header box insert at once.
    ''' </summary>
    Private Sub InitCouponVoucherInputForm()
        Select Case _discountType
            Case DiscountType.EVoucher
                txtCouponVoucherHeaderCode.Width = txtCouponVoucherNumber.Left + txtCouponVoucherNumber.Width - pnlAddDeleteCouponVoucher.Left
                txtCouponVoucherNumber.Visible = False
                lblNothing.Visible = False
            Case Else
                If InputCouponVoucherReadFromBarCode Then
                    txtCouponVoucherHeaderCode.Width = txtCouponVoucherNumber.Left + txtCouponVoucherNumber.Width - pnlAddDeleteCouponVoucher.Left
                    txtCouponVoucherNumber.Visible = False
                    lblNothing.Visible = False
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Every caption comes from GetLanguageText, keyed by page and text number. CouponOrVoucher
    ''' reuses text numbers 8 to 14 of the Coupon case, and EVoucher reuses number 9 for its
    ''' discount column, so those cases share stored texts with Coupon.
    ''' </summary>
    Private Sub SetTextInControl()
        cmdCancel.Text = POSLanguageFunction.GetLanguageText(enuLanguagePage.Coupon_Voucher, 1, "Close")
        chdProductName.Text = POSLanguageFunction.GetLanguageText(enuLanguagePage.Coupon_Voucher, 2, "          รายการ")
        chdProductAmount.Text = POSLanguageFunction.GetLanguageText(enuLanguagePage.Coupon_Voucher, 3, "  จำนวน")
        chdTotalPrice.Text = POSLanguageFunction.GetLanguageText(enuLanguagePage.Coupon_Voucher, 4, "ราคารวม       ")
        chdDiscountPrice.Text = POSLanguageFunction.GetLanguageText(enuLanguagePage.Coupon_Voucher, 5, "ส่วนลดอื่น")
        chdSalePrice.Text = POSLanguageFunction.GetLanguageText(enuLanguagePage.Coupon_Voucher, 6, "ราคาขายจริง  ")
        ' The delete column header is left blank; each of its cells carries its own button text.
        cmdColDeleteCouponVoucher.Text = ""
        lblTotal.Text = POSLanguageFunction.GetLanguageText(enuLanguagePage.Coupon_Voucher, 7, "ราคารวมทั้งหมด")
        ' The separator label between the header box and the number box;
        ' InitCouponVoucherInputForm hides it together with the number box.
        lblNothing.Text = "/"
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
        ' Only these four discount types get type-specific captions; any other type keeps the
        ' designer's text for these controls.
        Select Case _discountType
            Case DiscountType.Coupon
                lblVoucherCouponHeader.Text = POSLanguageFunction.GetLanguageText(enuLanguagePage.Coupon_Voucher, 8, "กรุณาใส่หมายเลขคูปอง")
                chdCVDiscountPrice.Text = POSLanguageFunction.GetLanguageText(enuLanguagePage.Coupon_Voucher, 9, "ส่วนลดคูปอง")
                pnlAddDeleteCouponVoucher.CaptionText = POSLanguageFunction.GetLanguageText(enuLanguagePage.Coupon_Voucher, 10, "คูปอง")
                lblHeader.Text = POSLanguageFunction.GetLanguageText(enuLanguagePage.Coupon_Voucher, 11, "ส่วนลดคูปอง")
                txtColCouponVoucherNumber.Text = POSLanguageFunction.GetLanguageText(enuLanguagePage.Coupon_Voucher, 12, "หมายเลขคูปอง")
                cmdInsertCouponVoucher.Text = POSLanguageFunction.GetLanguageText(enuLanguagePage.Coupon_Voucher, 13, "บันทึกหมายเลขคูปอง")
                Me.Text = POSLanguageFunction.GetLanguageText(enuLanguagePage.Coupon_Voucher, 14, "ส่วนลดคูปอง")
            Case DiscountType.Redeemvoucher
                lblVoucherCouponHeader.Text = POSLanguageFunction.GetLanguageText(enuLanguagePage.Coupon_Voucher, 15, "กรุณาใส่หมายเลข Voucher")
                chdCVDiscountPrice.Text = POSLanguageFunction.GetLanguageText(enuLanguagePage.Coupon_Voucher, 16, "ส่วนลด Voucher")
                pnlAddDeleteCouponVoucher.CaptionText = POSLanguageFunction.GetLanguageText(enuLanguagePage.Coupon_Voucher, 17, "Voucher")
                lblHeader.Text = POSLanguageFunction.GetLanguageText(enuLanguagePage.Coupon_Voucher, 18, "ส่วนลด Voucher")
                txtColCouponVoucherNumber.Text = POSLanguageFunction.GetLanguageText(enuLanguagePage.Coupon_Voucher, 19, "หมายเลข Voucher")
                cmdInsertCouponVoucher.Text = POSLanguageFunction.GetLanguageText(enuLanguagePage.Coupon_Voucher, 20, "บันทึกหมายเลข Voucher")
                Me.Text = POSLanguageFunction.GetLanguageText(enuLanguagePage.Coupon_Voucher, 21, "ส่วนลด Voucher")
            Case DiscountType.CouponOrVoucher
                lblVoucherCouponHeader.Text = POSLanguageFunction.GetLanguageText(enuLanguagePage.Coupon_Voucher, 8, "กรุณาใส่หมายเลขคูปอง/voucher")
                chdCVDiscountPrice.Text = POSLanguageFunction.GetLanguageText(enuLanguagePage.Coupon_Voucher, 9, "ส่วนลดคูปอง")
                pnlAddDeleteCouponVoucher.CaptionText = POSLanguageFunction.GetLanguageText(enuLanguagePage.Coupon_Voucher, 10, "คูปอง/ Voucher")
                lblHeader.Text = POSLanguageFunction.GetLanguageText(enuLanguagePage.Coupon_Voucher, 11, "ส่วนลดคูปอง/ Voucher")
                txtColCouponVoucherNumber.Text = POSLanguageFunction.GetLanguageText(enuLanguagePage.Coupon_Voucher, 12, "หมายเลขคูปอง/voucher")
                cmdInsertCouponVoucher.Text = POSLanguageFunction.GetLanguageText(enuLanguagePage.Coupon_Voucher, 13, "บันทึกคูปอง/voucher")
                Me.Text = POSLanguageFunction.GetLanguageText(enuLanguagePage.Coupon_Voucher, 14, "ส่วนลดคูปอง/ Voucher")
            Case DiscountType.EVoucher
                lblVoucherCouponHeader.Text = POSLanguageFunction.GetLanguageText(enuLanguagePage.Coupon_Voucher, 24, "กรุณาใส่หมายเลข e Voucher")
                chdCVDiscountPrice.Text = POSLanguageFunction.GetLanguageText(enuLanguagePage.Coupon_Voucher, 9, "ส่วนลดคูปอง")   '"ส่วนลด e Voucher" ขอใช้ของคูปอง
                pnlAddDeleteCouponVoucher.CaptionText = POSLanguageFunction.GetLanguageText(enuLanguagePage.Coupon_Voucher, 25, "e Voucher")
                lblHeader.Text = POSLanguageFunction.GetLanguageText(enuLanguagePage.Coupon_Voucher, 26, "ส่วนลดจาก e Voucher")
                txtColCouponVoucherNumber.Text = POSLanguageFunction.GetLanguageText(enuLanguagePage.Coupon_Voucher, 27, "หมายเลข e Voucher")
                cmdInsertCouponVoucher.Text = POSLanguageFunction.GetLanguageText(enuLanguagePage.Coupon_Voucher, 28, "บันทึก e Voucher")
                Me.Text = POSLanguageFunction.GetLanguageText(enuLanguagePage.Coupon_Voucher, 29, "ส่วนลดจาก e Voucher")
        End Select
    End Sub
    ''' <summary>
    ''' Coupon and Redeemvoucher have their own routines. Every other type, including EVoucher and
    ''' CouponOrVoucher, goes to the combined routine.
    ''' </summary>
    Private Sub cmdInsertCouponVoucher_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInsertCouponVoucher.Click
        Select Case _discountType
            Case DiscountType.Coupon
                CheckValidDataAndInsertCouponPromotionDetail()
            Case DiscountType.Redeemvoucher
                CheckValidDataAndInsertVoucherPromotionDetail()
            Case Else
                CheckValidDataAndInsertCouponOrVoucherOrEVoucherPromotionDetail()
        End Select
    End Sub
    ''' <summary>
    ''' e.Cell.Row.Index is used straight as an index into cvNumberList. This holds because both are
    ''' filled and emptied together in the same order.
    ''' </summary>
    Private Sub xptEditCouponVoucher_CellButtonClicked(ByVal sender As Object, ByVal e As XPTable.Events.CellButtonEventArgs) Handles xptEditCouponVoucher.CellButtonClicked
        Select Case e.Column
            Case POS_DELETECOUPONVOUCHER
                DeleteCouponVoucher(e.Cell.Row.Index)
            Case POS_EDITMANUALSELECTPROMOTION
                EditManualSelectPromotionForCouponVoucher(e.Cell.Row.Index)
        End Select
    End Sub
    ''' <summary>
    ''' Works in two passes. The first pass only finds out whether the entry was received from
    ''' redeem points, so that CanUseThisDiscountFunction can judge the delete for that case. The
    ''' second pass finds the entry again, undoes its use, removes it from the transaction, removes
    ''' the table row and the cvNumberList item at the same index, resets member promotion packages
    ''' and recalculates.
    ''' </summary>
    Private Sub DeleteCouponVoucher(ByVal indexInList As Integer)
        Dim calDiscountType As POSTypeClass.DiscountType
        ' Nothing to delete on an empty table.
        If xptEditCouponVoucher.TableModel.Rows.Count = 0 Then Exit Sub
        Dim isDeleteFromRedeem As Boolean = False
        Dim rowNo As Integer
        Dim cvNumberData As CouponVoucherNumberData
        Dim couponIndex As Integer
        ' Starts with zero elements (upper bound -1) and grows by one through ReDim Preserve for
        ' each system-issued entry removed.
        Dim refNoList(-1) As String
        Dim errMsg As String
        ' The redeem-point check runs only when discount from redeem points is switched on;
        ' otherwise isDeleteFromRedeem stays False.
        If clsUtilData.POSDiscountFromRedeemPoint Then
            cvNumberData = cvNumberList.Item(indexInList)
            Select Case cvNumberData.DiscountType
                Case CV_TYPE_COUPON
                    Dim couponDetail As CouponDetail_Data
                    For rowNo = 0 To _transDetail.TransactionDiscountDetail.CouponDetailList.Count - 1
                        couponDetail = _transDetail.TransactionDiscountDetail.CouponDetailList.Item(rowNo)
                        ' An entry counts as from redeem only if both the number matches and its
                        ' IsReuse is ReceiveFromRedeemPoint. The first match ends the search.
                        If couponDetail.CouponNo = cvNumberData.CouponVoucherNo And couponDetail.IsReuse = enuReuseCV_Type.ReceiveFromRedeemPoint Then
                            isDeleteFromRedeem = True
                            Exit For
                        End If
                    Next
                Case CV_TYPE_VOUCHER
                    Dim voucherDetail As VoucherDetail_Data
                    For rowNo = 0 To _transDetail.TransactionDiscountDetail.VoucherDetailList.Count - 1
                        voucherDetail = _transDetail.TransactionDiscountDetail.VoucherDetailList.Item(rowNo)
                        If voucherDetail.VoucherNo = cvNumberData.CouponVoucherNo And voucherDetail.IsReuse = enuReuseCV_Type.ReceiveFromRedeemPoint Then
                            isDeleteFromRedeem = True
                            Exit For
                        End If
                    Next
            End Select
        End If
        ' If the operation is refused, the method leaves before anything in the transaction or the
        ' table has been changed.
        If Not CanUseThisDiscountFunction(clsVariable, _transDetail, isDeleteFromRedeem, POSTypeClass.ManageOrderOperation.DeleteCouponVoucher) Then
            Exit Sub
        End If
        cvNumberData = cvNumberList.Item(indexInList)
        Select Case cvNumberData.DiscountType
            Case CV_TYPE_COUPON
                Dim couponDetail As CouponDetail_Data
                couponIndex = -1
                ' Takes the first coupon whose CouponNo matches. Later coupons with the same
                ' number are not touched.
                For rowNo = 0 To _transDetail.TransactionDiscountDetail.CouponDetailList.Count - 1
                    couponDetail = _transDetail.TransactionDiscountDetail.CouponDetailList.Item(rowNo)
                    If couponDetail.CouponNo = cvNumberData.CouponVoucherNo Then
                        couponIndex = rowNo
                        Exit For
                    End If
                Next
                ' If no coupon matches, the method leaves with the table row and the cvNumberList
                ' item still in place.
                If couponIndex = -1 Then Exit Sub
                couponDetail = _transDetail.TransactionDiscountDetail.CouponDetailList.Item(couponIndex)
                ' Redeem-point coupons are handed back through DeleteDiscountFromRedeem, with the
                ' staff, date and computer ID taken from clsUtilData.
                If clsUtilData.POSDiscountFromRedeemPoint And couponDetail.IsReuse = enuReuseCV_Type.ReceiveFromRedeemPoint Then
                    POSRedeemPoint.POSRewardAndRedeemPoint.DeleteDiscountFromRedeem(clsVariable.POSDBUtil, clsVariable.POSConn, couponDetail.CouponTypeID, couponDetail.CouponNo, clsUtilData.POSStaffData.iStaffID, clsUtilData.POSCurrentDate, clsUtilData.POSComputerID)
                End If
                ' E-voucher coupons get their status reset through the e-voucher module. If that
                ' fails, the error is shown and the method leaves before the coupon is removed
                ' from the transaction or the table.
                If couponDetail.IsReuse = enuReuseCV_Type.EVoucher Then
                    errMsg = ""
                    If Not POSEVoucherModule.POSEVoucherModule.UseEVoucher_ReSetStatusAndUseInfoWhenDeleteVoucher(Me.clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail, couponDetail.CouponNo, errMsg) Then
                        POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(errMsg, POSLanguageFunction.GetLanguageText(enuLanguagePage.MenuOther, 6, "ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                Else
                    ' A system-issued coupon's ReferenceNo is collected so that its member
                    ' promotion package can be reset once the coupon is gone.
                    If couponDetail.IsReuse = enuReuseCV_Type.EVoucher_VoucherOrCoupon_ReceiveFromSystem Then
                        ReDim Preserve refNoList(refNoList.Length)
                        refNoList(refNoList.Length - 1) = couponDetail.ReferenceNo
                    End If
                    ' Non-e-voucher coupons have their usage record removed, keyed by type ID,
                    ' coupon ID and the computer ID stored with the coupon.
                    POSDiscountMySQL.DeleteUseVoucherCoupon(clsVariable.POSDBUtil, clsVariable.POSConn, couponDetail.CouponTypeID, couponDetail.CouponID, couponDetail.CouponComputerID)
                End If
                ' For PromotionAmounType 0 or 100 nothing extra happens. Any other value clears
                ' the bonus products and next-receipt coupons or vouchers tied to the coupon's
                ' price group.
                Select Case couponDetail.PromotionAmounType
                    Case 0, 100

                    Case Else
                        CalculateNPromotionVersion6.ClearAllBonusProductAndNextReceiptCouponVoucherInTransaction(clsVariable, couponDetail.PriceGroupID, couponDetail.PromotionAmounType, _transDetail)
                End Select
                ' This runs while the coupon is still in CouponDetailList; the RemoveAt comes only
                ' after it.
                CalculateDiscountModule.ProcessWhenRemoveCouponDataFromList(clsVariable, _transDetail, couponDetail)

                _transDetail.TransactionDiscountDetail.CouponDetailList.RemoveAt(couponIndex)
                ' Chooses the coupon recalculation at the end of the method.
                calDiscountType = POSTypeClass.DiscountType.Coupon
            ' Same steps as for a coupon, using the voucher fields, but without the bonus-product
            ' clearing step.
            Case CV_TYPE_VOUCHER
                Dim voucherDetail As VoucherDetail_Data
                couponIndex = -1
                For rowNo = 0 To _transDetail.TransactionDiscountDetail.VoucherDetailList.Count - 1
                    voucherDetail = _transDetail.TransactionDiscountDetail.VoucherDetailList.Item(rowNo)
                    If voucherDetail.VoucherNo = cvNumberData.CouponVoucherNo Then
                        couponIndex = rowNo
                        Exit For
                    End If
                Next
                If couponIndex = -1 Then Exit Sub
                voucherDetail = _transDetail.TransactionDiscountDetail.VoucherDetailList.Item(couponIndex)
                If clsUtilData.POSDiscountFromRedeemPoint And voucherDetail.IsReuse = enuReuseCV_Type.ReceiveFromRedeemPoint Then
                    POSRedeemPoint.POSRewardAndRedeemPoint.DeleteDiscountFromRedeem(clsVariable.POSDBUtil, clsVariable.POSConn, voucherDetail.VoucherTypeID, voucherDetail.VoucherNo, clsUtilData.POSStaffData.iStaffID, clsUtilData.POSCurrentDate, clsUtilData.POSComputerID)
                End If
                If voucherDetail.IsReuse = enuReuseCV_Type.EVoucher Then
                    errMsg = ""
                    If Not POSEVoucherModule.POSEVoucherModule.UseEVoucher_ReSetStatusAndUseInfoWhenDeleteVoucher(Me.clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail, voucherDetail.VoucherNo, errMsg) Then
                        POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(errMsg, POSLanguageFunction.GetLanguageText(enuLanguagePage.MenuOther, 6, "ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                Else
                    If voucherDetail.IsReuse = enuReuseCV_Type.EVoucher_VoucherOrCoupon_ReceiveFromSystem Then
                        ReDim Preserve refNoList(refNoList.Length)
                        refNoList(refNoList.Length - 1) = voucherDetail.ReferenceNo
                    End If
                    POSDiscountMySQL.DeleteUseVoucherCoupon(clsVariable.POSDBUtil, clsVariable.POSConn, voucherDetail.VoucherTypeID, voucherDetail.VoucherID, voucherDetail.VoucherComputerID)
                End If

                CalculateDiscountModule.ProcessWhenRemoveVoucherDataFromList(clsVariable, _transDetail, voucherDetail)
                _transDetail.TransactionDiscountDetail.VoucherDetailList.RemoveAt(couponIndex)
                calDiscountType = POSTypeClass.DiscountType.Voucher
        End Select
        ' The table row and the cvNumberList item are removed at the same index so that the two
        ' stay aligned for later clicks.
        xptEditCouponVoucher.TableModel.Rows.RemoveAt(indexInList)
        cvNumberList.RemoveAt(indexInList)
        ' Package reset runs only if a system-issued coupon or voucher was removed.
        If refNoList.Length > 0 Then
            MemberPromotionPackage_ResetPromotionPackageFromReferenceNo(clsVariable, refNoList, _transDetail)
        End If
        ' Recalculates and redraws the order listview. The entry table is not rebuilt here because
        ' the row was already removed by hand.
        CalculateCouponVoucherPromotionDetail(calDiscountType)
    End Sub
    ''' <summary>
    ''' Opens manual selection of orders for the promotion behind a coupon or voucher. It goes on
    ''' only for rows flagged 1 and only if the entry and at least one promotion-detail row for its
    ''' PriceGroupID exist.
    ''' </summary>
    Private Sub EditManualSelectPromotionForCouponVoucher(ByVal indexInList As Integer)
        If xptEditCouponVoucher.TableModel.Rows.Count = 0 Then Exit Sub
        Dim calDiscountType As POSTypeClass.DiscountType
        Dim cvNumberData As CouponVoucherNumberData
        cvNumberData = cvNumberList.Item(indexInList)
        ' Rows without manual selection have a blank, non-editable edit cell, but a click is still
        ' checked here.
        If cvNumberData.IsManualSelectPromotion <> 1 Then Exit Sub
        Dim tbPromotionDetail As New DataTable
        Dim couponIndex As Integer
        Dim rowNo As Integer
        Select Case cvNumberData.DiscountType
            Case CV_TYPE_COUPON
                Dim couponDetail As CouponDetail_Data
                couponIndex = -1
                For rowNo = 0 To _transDetail.TransactionDiscountDetail.CouponDetailList.Count - 1
                    couponDetail = _transDetail.TransactionDiscountDetail.CouponDetailList.Item(rowNo)
                    If couponDetail.CouponNo = cvNumberData.CouponVoucherNo Then
                        couponIndex = rowNo
                        Exit For
                    End If
                Next
                If couponIndex = -1 Then Exit Sub
                couponDetail = _transDetail.TransactionDiscountDetail.CouponDetailList.Item(couponIndex)
                ' Reads the promotion detail for the coupon's price group. Only its first row is
                ' passed on.
                tbPromotionDetail = POSDiscountMySQL.GetPromotionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, couponDetail.PriceGroupID)
                calDiscountType = POSTypeClass.DiscountType.Coupon
            Case CV_TYPE_VOUCHER
                Dim voucherDetail As VoucherDetail_Data
                couponIndex = -1
                For rowNo = 0 To _transDetail.TransactionDiscountDetail.VoucherDetailList.Count - 1
                    voucherDetail = _transDetail.TransactionDiscountDetail.VoucherDetailList.Item(rowNo)
                    If voucherDetail.VoucherNo = cvNumberData.CouponVoucherNo Then
                        couponIndex = rowNo
                        Exit For
                    End If
                Next
                If couponIndex = -1 Then Exit Sub
                voucherDetail = _transDetail.TransactionDiscountDetail.VoucherDetailList.Item(couponIndex)
                tbPromotionDetail = POSDiscountMySQL.GetPromotionDetail(clsVariable.POSDBUtil, clsVariable.POSConn, voucherDetail.PriceGroupID)
                calDiscountType = POSTypeClass.DiscountType.Voucher
        End Select
        If tbPromotionDetail.Rows.Count = 0 Then Exit Sub
        ' couponIndex is the position in CouponDetailList or in VoucherDetailList, depending on
        ' which branch found the entry.
        Dim frmEditManualSelect As New frmManualSelectOrderForPromotion(clsVariable, _transDetail, tbPromotionDetail.Rows(0), couponIndex)
        frmEditManualSelect.ShowDialog()
        ' If the dialog is cancelled, no recalculation and no redraw happen.
        If frmEditManualSelect.ClickCancel Then
            Exit Sub
        End If
        CalculateCouponVoucherPromotionDetail(calDiscountType)
    End Sub


    ''' <summary>
    ''' Bonus orders that were not yet submitted are submitted before the form closes.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        CalculateDiscountModule.CheckAndSubmitUnSubmitBonusOrder(clsVariable, _transDetail)
        Me.Close()
    End Sub

    ''' <summary>
    ''' The order matters. cvNumberList must exist before LoadCurrentCouponVoucherDiscount fills it.
    ''' The input layout is set before focus is given. txtTarget gets a default so the keypad works
    ''' before any Enter event fires.
    ''' </summary>
    Private Sub frmCouponVoucherDiscount_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cvNumberList = New List(Of CouponVoucherNumberData)
        InitCouponVoucherInputForm()
        txtTarget = txtCouponVoucherHeaderCode
        LoadCurrentCouponVoucherDiscount()
        txtCouponVoucherHeaderCode.Select()
    End Sub
    ''' <summary>
    ''' The edit-promotion column is shown only if at least one listed entry has
    ''' IsManualSelectPromotion = 1. Both button columns are reset to DEFAULT_LEN_DELETEBUTTON each
    ''' time.
    ''' </summary>
    Private Sub CheckCouponVoucherTableListViewAppearance()
        Dim isEditManualSelectPromotion As Boolean = False
        Dim cvNumberData As CouponVoucherNumberData
        For Each cvNumberData In cvNumberList
            If cvNumberData.IsManualSelectPromotion = 1 Then
                isEditManualSelectPromotion = True
                Exit For
            End If
        Next
        cmdColDeleteCouponVoucher.Width = DEFAULT_LEN_DELETEBUTTON
        cmdColEditManualSelectPromotion.Width = DEFAULT_LEN_DELETEBUTTON
        If isEditManualSelectPromotion = False Then
            cmdColEditManualSelectPromotion.Visible = False
        Else
            cmdColEditManualSelectPromotion.Visible = True
        End If
    End Sub
    ''' <summary>
    ''' Enter in the header box works as follows. If the box is empty, focus stays. If there is no
    ''' number box, the entry is inserted. If the number box already has text, focus moves there.
    ''' For EVoucher the entry is inserted directly. If the header is not a next-coupon/voucher
    ''' header, focus moves to the number box. Otherwise the entry is inserted without a number.
    ''' </summary>
    Private Sub txtCouponVoucherHeaderCode_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCouponVoucherHeaderCode.KeyPress
        Select Case e.KeyChar
            Case ChrW(Keys.Enter)
                If Trim(txtCouponVoucherHeaderCode.Text) = "" Then
                    txtCouponVoucherHeaderCode.Select()
                ElseIf txtCouponVoucherNumber.Visible = False Then
                    cmdInsertCouponVoucher.PerformClick()
                Else
                    If Trim(txtCouponVoucherNumber.Text) <> "" Then
                        txtCouponVoucherNumber.Select()
                    ElseIf _discountType = DiscountType.EVoucher Then
                        CheckValidDataAndInsertCouponOrVoucherOrEVoucherPromotionDetail()
                    ElseIf Not CalculateDiscountModule.IsCouponVoucherPromotionDetailByNextCouponVoucher(clsVariable, txtCouponVoucherHeaderCode.Text) Then
                        txtCouponVoucherNumber.Select()
                    Else
                        cmdInsertCouponVoucher.PerformClick()
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Points the keypad at the header box whenever it gets focus.
    ''' </summary>
    Private Sub txtCouponVoucherHeaderCode_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCouponVoucherHeaderCode.Enter
        txtTarget = txtCouponVoucherHeaderCode
    End Sub
    ''' <summary>
    ''' Points the keypad at the number box whenever it gets focus.
    ''' </summary>
    Private Sub txtCouponVoucherNumber_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtCouponVoucherNumber.Enter
        txtTarget = txtCouponVoucherNumber
    End Sub
    ''' <summary>
    ''' Enter in the number box inserts by discount type. Unlike the insert button, types other than
    ''' the four listed do nothing here.
    ''' </summary>
    Private Sub txtCouponVoucherNumber_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtCouponVoucherNumber.KeyPress
        Select Case e.KeyChar
            Case ChrW(Keys.Enter)
                Select Case _discountType
                    Case DiscountType.Coupon
                        CheckValidDataAndInsertCouponPromotionDetail()
                    Case DiscountType.Redeemvoucher
                        CheckValidDataAndInsertVoucherPromotionDetail()
                    Case DiscountType.EVoucher, DiscountType.CouponOrVoucher
                        CheckValidDataAndInsertCouponOrVoucherOrEVoucherPromotionDetail()
                End Select
        End Select
    End Sub
    ''' <summary>
    ''' Splits the header box text into a front and a rear part. A front-part digit count wins over
    ''' a delimiter. For example, with 4 digits "ABCD1234" gives "ABCD" and "1234", and "ABC" gives
    ''' "ABC" and "". With delimiter "-", "AB-77" gives "AB" and "77", because the rear part starts
    ''' one character after the match. With neither setting, the whole text is the front part and
    ''' the rear part is "1". Returns True on every path.
    ''' </summary>
    Private Function GetCouponVoucherNumberReadFromBarCode(ByRef frontPart As String, ByRef rearPart As String) As Boolean
        Dim strCV As String = Trim(txtCouponVoucherHeaderCode.Text)
        Dim pos As Integer
        ' Empty or blank input gives two empty parts.
        If strCV = "" Then
            frontPart = ""
            rearPart = ""
        ElseIf InputCouponVoucherFrontPartDigit > 0 Then
            If Len(strCV) <= InputCouponVoucherFrontPartDigit Then
                frontPart = strCV
                rearPart = ""
            Else
                frontPart = Mid(strCV, 1, InputCouponVoucherFrontPartDigit)
                rearPart = Mid(strCV, InputCouponVoucherFrontPartDigit + 1)
            End If
        ElseIf InputCouponVoucherDelimeter <> "" Then
            pos = InStr(strCV, InputCouponVoucherDelimeter)
            If pos = 0 Then
                frontPart = strCV
                rearPart = ""
            Else
                frontPart = Mid(strCV, 1, pos - 1)
                rearPart = Mid(strCV, pos + 1)
            End If
        Else
            'no partern
            frontPart = strCV
            rearPart = CStr(1)
        End If
        Return True
    End Function
    ''' <summary>
    ''' Order of work: split the input, check permission, then attach the coupon. On failure, focus
    ''' goes back to the header box with the typed text kept for correction. On success, the table
    ''' is rebuilt (which also redraws), the boxes are cleared and the coupon discount is
    ''' recalculated (which redraws again).
    ''' </summary>
    Private Sub CheckValidDataAndInsertCouponPromotionDetail()
        Dim frontPart As String
        Dim rearPart As String
        frontPart = ""
        rearPart = ""
        If InputCouponVoucherReadFromBarCode Then
            If Not GetCouponVoucherNumberReadFromBarCode(frontPart, rearPart) Then
                Exit Sub
            End If
        Else
            ' Without barcode reading, the two boxes are used as they are, untrimmed.
            frontPart = txtCouponVoucherHeaderCode.Text
            rearPart = txtCouponVoucherNumber.Text
        End If
        If Not CalculateDiscountModule.CanUseThisDiscountFunction(clsVariable, _transDetail, False, POSTypeClass.ManageOrderOperation.InputCouponVoucher) Then
            Exit Sub
        End If
        ' The empty string and False passed here are the same values the voucher routine passes in
        ' the same positions.
        If Not CalculateDiscountModule.RetrieveCouponPromotionDetailByCouponHeader(clsVariable, _transDetail, frontPart, rearPart, "", False) Then
            txtCouponVoucherHeaderCode.Select()
            Exit Sub
        End If
        LoadCurrentCouponVoucherDiscount()
        ClearCouponVoucherTextBox()
        txtCouponVoucherHeaderCode.Select()
        CalculateCouponVoucherPromotionDetail(POSTypeClass.DiscountType.Coupon)
    End Sub

    ''' <summary>
    ''' Empties both input boxes, whichever one the keypad is pointing at.
    ''' </summary>
    Private Sub ClearCouponVoucherTextBox()
        txtCouponVoucherHeaderCode.Text = ""
        txtCouponVoucherNumber.Text = ""
    End Sub
    ''' <summary>
    ''' Recalculates the discount for Coupon or Voucher only. Any other value just redraws. On a
    ''' calculation error the message is shown and the redraw is skipped, so the listview keeps its
    ''' old figures.
    ''' </summary>
    Private Sub CalculateCouponVoucherPromotionDetail(ByVal calDiscountType As POSTypeClass.DiscountType)
        Dim errMsg As String
        errMsg = ""
        Select Case calDiscountType
            Case POSTypeClass.DiscountType.Coupon
                If Not CalculateDiscountModule.CalculateDiscountForNormalTransaction(clsVariable, _transDetail, POSTypeClass.DiscountType.Coupon, True, errMsg) Then
                    POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(errMsg, POSLanguageFunction.GetLanguageText(enuLanguagePage.Coupon_Voucher, 22, "Error"), MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
            Case POSTypeClass.DiscountType.Voucher
                If Not CalculateDiscountModule.CalculateDiscountForNormalTransaction(clsVariable, _transDetail, POSTypeClass.DiscountType.Voucher, True, errMsg) Then
                    POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(errMsg, POSLanguageFunction.GetLanguageText(enuLanguagePage.Coupon_Voucher, 22, "Error"), MessageBoxIcon.Exclamation)
                    Exit Sub
                End If
        End Select
        DisplayOrderDetailAndDiscountInListview()
    End Sub
    ''' <summary>
    ''' Same flow as the coupon insert, but it calls the voucher retrieval with a new, empty
    ''' EVoucher_Data.
    ''' </summary>
    Private Sub CheckValidDataAndInsertVoucherPromotionDetail()
        Dim frontPart As String
        Dim rearPart As String
        frontPart = ""
        rearPart = ""
        If InputCouponVoucherReadFromBarCode Then
            If Not GetCouponVoucherNumberReadFromBarCode(frontPart, rearPart) Then
                Exit Sub
            End If
        Else
            frontPart = txtCouponVoucherHeaderCode.Text
            rearPart = txtCouponVoucherNumber.Text
        End If
        If Not CalculateDiscountModule.CanUseThisDiscountFunction(clsVariable, _transDetail, False, POSTypeClass.ManageOrderOperation.InputCouponVoucher) Then
            Exit Sub
        End If
        ' The three False arguments and the fresh EVoucher_Data are passed the same way on every
        ' call from this form.
        If Not CalculateDiscountModule.RetrieveVoucherPromotionDetailByVoucherHeader(clsVariable, _transDetail, frontPart, rearPart, "", False, False, False, New POSEVoucherModule.EVoucher_Data) Then
            txtCouponVoucherHeaderCode.Select()
            Exit Sub
        End If
        LoadCurrentCouponVoucherDiscount()
        ClearCouponVoucherTextBox()
        txtCouponVoucherHeaderCode.Select()
        CalculateCouponVoucherPromotionDetail(POSTypeClass.DiscountType.Voucher)
    End Sub
    ''' <summary>
    ''' Permission is checked before any parsing. Which recalculation runs depends on
    ''' retDiscountType, as set by the retrieval call. If that value is neither 4 nor 5, only the
    ''' redraw done by LoadCurrentCouponVoucherDiscount happens.
    ''' </summary>
    Private Sub CheckValidDataAndInsertCouponOrVoucherOrEVoucherPromotionDetail()
        If Not CalculateDiscountModule.CanUseThisDiscountFunction(clsVariable, _transDetail, False, POSTypeClass.ManageOrderOperation.InputCouponVoucher) Then
            Exit Sub
        End If
        Dim retDiscountType As Integer
        Select Case _discountType
            Case DiscountType.EVoucher
                ' The text is upper-cased back into the box before it is read, so the e-voucher
                ' lookup always gets the upper-case number.
                txtCouponVoucherHeaderCode.Text = UCase(txtCouponVoucherHeaderCode.Text)
                Dim fullNumber As String = txtCouponVoucherHeaderCode.Text
                ' The full string goes in unsplit, and the module reports through retDiscountType
                ' whether it was attached as a coupon or as a voucher.
                If Not CalculateDiscountModule.RetrieveVoucherOrCouponPromotionDetailFromEVoucher(clsVariable, _transDetail, fullNumber, "", retDiscountType) Then
                    txtCouponVoucherHeaderCode.Select()
                    Exit Sub
                End If
            Case Else
                Dim frontPart As String = ""
                Dim rearPart As String = ""
                ' For plain CouponOrVoucher the input is split the same way as for the single-type
                ' routines.
                If InputCouponVoucherReadFromBarCode Then
                    If Not GetCouponVoucherNumberReadFromBarCode(frontPart, rearPart) Then
                        Exit Sub
                    End If
                Else
                    frontPart = txtCouponVoucherHeaderCode.Text
                    rearPart = txtCouponVoucherNumber.Text
                End If
                If Not CalculateDiscountModule.RetrieveVoucherOrCouponPromotionDetailByHeader(clsVariable, _transDetail, frontPart, rearPart, "", False, retDiscountType) Then
                    txtCouponVoucherHeaderCode.Select()
                    Exit Sub
                End If
        End Select
        LoadCurrentCouponVoucherDiscount()
        ClearCouponVoucherTextBox()
        txtCouponVoucherHeaderCode.Select()
        Select Case retDiscountType
            Case CV_TYPE_VOUCHER
                CalculateCouponVoucherPromotionDetail(POSTypeClass.DiscountType.Voucher)
            Case CV_TYPE_COUPON
                CalculateCouponVoucherPromotionDetail(POSTypeClass.DiscountType.Coupon)
        End Select
    End Sub
    ''' <summary>
    ''' Adds one table row whose cells line up with the POS_ column constants. Rows without manual
    ''' selection get a blank edit cell marked not editable.
    ''' </summary>
    Private Sub InsertCouponVoucherIntoTableListview(ByVal couponVoucherNumber As String, ByVal isManualSelectPromotion As Integer)
        Dim xptCell As XPTable.Models.Cell
        Dim xptRow As New XPTable.Models.Row
        xptRow.Cells.Add(New XPTable.Models.Cell(""))
        xptRow.Cells.Add(New XPTable.Models.Cell(couponVoucherNumber))
        xptRow.Cells.Add(New XPTable.Models.Cell(POSLanguageFunction.GetLanguageText(enuLanguagePage.Coupon_Voucher, 23, "ลบ")))
        If isManualSelectPromotion = 1 Then
            xptCell = New XPTable.Models.Cell(POSLanguageFunction.GetLanguageText(enuLanguagePage.Coupon_Voucher, 30, "แก้ไข"))
        Else
            xptCell = New XPTable.Models.Cell("")
            xptCell.Editable = False
        End If
        xptRow.Cells.Add(xptCell)
        xptEditCouponVoucher.TableModel.Rows.Add(xptRow)
    End Sub
    ''' <summary>
    ''' Rebuilds the entry table and cvNumberList from the transaction, then redraws. Types are
    ''' listed in the order of CalculateDiscountPriority. Types missing from it are appended,
    ''' voucher before coupon. For example, priority [Coupon] gives [Coupon, Voucher], and an empty
    ''' priority gives [Voucher, Coupon].
    ''' </summary>
    Private Sub LoadCurrentCouponVoucherDiscount()
        ' Both lists are emptied together so that their indexes stay aligned.
        cvNumberList.Clear()
        xptEditCouponVoucher.TableModel.Rows.Clear()
        Dim voucherFlag As Boolean
        Dim couponFlag As Boolean
        Dim addDiscountTypeList() As POSTypeClass.DiscountType = {}
        Dim i As Integer
        For i = 0 To clsUtilData.CalculateDiscountPriority.Count - 1
            Select Case clsUtilData.CalculateDiscountPriority(i)
                Case POSTypeClass.DiscountType.Coupon
                    ReDim Preserve addDiscountTypeList(addDiscountTypeList.Length)
                    addDiscountTypeList(addDiscountTypeList.Length - 1) = POSTypeClass.DiscountType.Coupon
                    couponFlag = True
                Case POSTypeClass.DiscountType.Voucher
                    ReDim Preserve addDiscountTypeList(addDiscountTypeList.Length)
                    addDiscountTypeList(addDiscountTypeList.Length - 1) = POSTypeClass.DiscountType.Voucher
                    voucherFlag = True
            End Select
        Next
        ' Each missing type is added so its entries are still listed even when the priority
        ' setting leaves it out.
        If voucherFlag = False Then
            ReDim Preserve addDiscountTypeList(addDiscountTypeList.Length)
            addDiscountTypeList(addDiscountTypeList.Length - 1) = POSTypeClass.DiscountType.Voucher
        End If
        If couponFlag = False Then
            ReDim Preserve addDiscountTypeList(addDiscountTypeList.Length)
            addDiscountTypeList(addDiscountTypeList.Length - 1) = POSTypeClass.DiscountType.Coupon
        End If
        For i = 0 To addDiscountTypeList.Length - 1
            Select Case addDiscountTypeList(i)
                Case POSTypeClass.DiscountType.Coupon
                    Select Case _discountType
                        ' Coupon and CouponOrVoucher forms list coupons except e-voucher ones. The
                        ' Redeemvoucher form lists no coupons at all.
                        Case DiscountType.Coupon, DiscountType.CouponOrVoucher
                            Dim couponDetail As CouponDetail_Data
                            For Each couponDetail In _transDetail.TransactionDiscountDetail.CouponDetailList
                                If couponDetail.IsReuse = enuReuseCV_Type.EVoucher Then
                                    'cannot cancel discount from eVoucher
                                    Continue For
                                End If
                                InsertCouponVoucherIntoTableListview(couponDetail.CouponNo, couponDetail.IsManualSelectPromotion)
                                cvNumberList.Add(CouponVoucherNumberData.NewCouponVoucherNumber(couponDetail.CouponNo, CV_TYPE_COUPON, couponDetail.IsManualSelectPromotion))
                            Next
                        ' The EVoucher form lists only coupons that came from an e-voucher.
                        Case DiscountType.EVoucher
                            Dim couponDetail As CouponDetail_Data
                            For Each couponDetail In _transDetail.TransactionDiscountDetail.CouponDetailList
                                If couponDetail.IsReuse <> enuReuseCV_Type.EVoucher Then
                                    Continue For
                                End If
                                InsertCouponVoucherIntoTableListview(couponDetail.CouponNo, couponDetail.IsManualSelectPromotion)
                                cvNumberList.Add(CouponVoucherNumberData.NewCouponVoucherNumber(couponDetail.CouponNo, CV_TYPE_COUPON, couponDetail.IsManualSelectPromotion))
                            Next
                    End Select
                Case POSTypeClass.DiscountType.Voucher
                    Select Case _discountType
                        ' Redeemvoucher and CouponOrVoucher forms list vouchers except e-voucher
                        ' ones. The Coupon form lists no vouchers.
                        Case DiscountType.Redeemvoucher, DiscountType.CouponOrVoucher
                            Dim voucherDetail As VoucherDetail_Data
                            For Each voucherDetail In _transDetail.TransactionDiscountDetail.VoucherDetailList
                                If voucherDetail.IsReuse = enuReuseCV_Type.EVoucher Then
                                    'cannot cancel discount from eVoucher
                                    Continue For
                                End If
                                InsertCouponVoucherIntoTableListview(voucherDetail.VoucherNo, voucherDetail.IsManualSelectPromotion)
                                cvNumberList.Add(CouponVoucherNumberData.NewCouponVoucherNumber(voucherDetail.VoucherNo, CV_TYPE_VOUCHER, voucherDetail.IsManualSelectPromotion))
                            Next
                        ' The EVoucher form lists only vouchers that came from an e-voucher.
                        Case DiscountType.EVoucher
                            Dim voucherDetail As VoucherDetail_Data
                            For Each voucherDetail In _transDetail.TransactionDiscountDetail.VoucherDetailList
                                If voucherDetail.IsReuse <> enuReuseCV_Type.EVoucher Then
                                    Continue For
                                End If
                                InsertCouponVoucherIntoTableListview(voucherDetail.VoucherNo, voucherDetail.IsManualSelectPromotion)
                                cvNumberList.Add(CouponVoucherNumberData.NewCouponVoucherNumber(voucherDetail.VoucherNo, CV_TYPE_VOUCHER, voucherDetail.IsManualSelectPromotion))
                            Next
                    End Select
            End Select
        Next
        ' The appearance check needs the finished cvNumberList to decide whether the edit column
        ' is shown.
        CheckCouponVoucherTableListViewAppearance()
        DisplayOrderDetailAndDiscountInListview()
    End Sub
    ''' <summary>
    ''' Recomputes the transaction summary, stores it back into _transDetail, and fills the
    ''' listview. First come the visible orders, then a Sub Total, then promotion, other discount,
    ''' service charge, other income and VAT lines, the grand total and a promotion summary.
    ''' lblSalePrice gets the same grand total.
    ''' </summary>
    Private Sub DisplayOrderDetailAndDiscountInListview()
        Dim tOrder As DataTable = CalculateDiscountModule.GetAndSetOrderDetailForDisplayOrderDetail(clsVariable, _transDetail, "")
        ' The summary is recalculated here, not read, so later lines that use TransactionSummary
        ' show the current discount state.
        _transDetail.TransactionSummary = RefreshTransactionModule.CalculateAndDisplayTransactionSummaryForTransaction(clsVariable, _transDetail, False)

        ' With prices shown at the product-set parent, the discount and price columns of each
        ' parent's non-comment child orders (linked by iOrderLinkID) are added into the parent's
        ' row of tOrder.
        If clsUtilData.POSDisplayPriceAtProductSetParent Then
            Dim order1 As Data_OrderDetail
            Dim order2 As Data_OrderDetail
            Dim bufOrderID As String
            Dim dr As DataRow()
            Dim dr1 As DataRow()
            For Each order1 In _transDetail.OrderList
                Select Case order1.iProductSetType
                    Case ProductSet.ProductType_ProductSetParent, ProductSet.ProductType_PackSet, ProductSet.ProductType_OptionSet
                        bufOrderID = ""
                        For Each order2 In _transDetail.OrderList
                            If order2.iOrderLinkID = order1.iOrderID And order2.bIsComment = False Then
                                ' Builds an ID list. For example, children 11 and 12 give "11, 12,
                                ' ", which is trimmed below to "11, 12" for the IN filter.
                                bufOrderID = bufOrderID & CStr(order2.iOrderID) & ", "
                            End If
                        Next
                        If bufOrderID <> "" Then
                            dr = tOrder.Select("OrderID = " & order1.iOrderID)
                            ' The sums are made only if the parent itself has a row in tOrder.
                            If dr.Length <> 0 Then
                                bufOrderID = Mid(bufOrderID, 1, Len(bufOrderID) - 2)
                                dr1 = tOrder.Select("OrderID IN (" & bufOrderID & ") ")
                                Dim i As Integer
                                For i = 0 To dr1.Length - 1
                                    dr(0)("PricePromotionDiscount") += dr1(i)("PricePromotionDiscount")  'ส่วนลด ตัดสต๊อค อ้างอิงสินค้าหลัก
                                    dr(0)("EachProductOtherDiscount") += dr1(i)("EachProductOtherDiscount")
                                    dr(0)("OtherPercentDiscount") += dr1(i)("OtherPercentDiscount")
                                    dr(0)("MemberDiscount") += dr1(i)("MemberDiscount")
                                    dr(0)("StaffDiscount") += dr1(i)("StaffDiscount")
                                    dr(0)("CouponDiscount") += dr1(i)("CouponDiscount")
                                    dr(0)("CalculatePrice") += dr1(i)("CalculatePrice")
                                    dr(0)("VoucherDiscount") += dr1(i)("VoucherDiscount")
                                Next
                            End If
                        End If
                End Select
            Next
            ' Rows of member pack sets and options not in a set have all eight discount and price
            ' columns set to zero in tOrder.
            For Each order1 In _transDetail.OrderList
                Select Case order1.iProductSetType
                    Case ProductSet.ProductType_MemberPackSet, ProductSet.ProductType_OptionProduct_NotInSet
                        dr = tOrder.Select("OrderID = " & order1.iOrderID)
                        If dr.Length <> 0 Then
                            dr(0)("PricePromotionDiscount") = 0
                            dr(0)("EachProductOtherDiscount") = 0
                            dr(0)("OtherPercentDiscount") = 0
                            dr(0)("MemberDiscount") = 0
                            dr(0)("StaffDiscount") = 0
                            dr(0)("CouponDiscount") = 0
                            dr(0)("CalculatePrice") = 0
                            dr(0)("VoucherDiscount") = 0
                        End If
                End Select
            Next
        End If

        lvwDisplayOrderDetail.Items.Clear()
        '*******************************************************************
        'list all products and promotion in this transaction
        '*******************************************************************

        Dim showFlag As Boolean
        Dim drows As DataRow()
        Dim strPromotionName As String
        Dim orderPromotionPrice As Decimal
        Dim orderTotalPrice As Decimal
        Dim totalOrder As Decimal, totalTotalPrice As Decimal, totalPriceBefSalePrice As Decimal
        Dim totalCVDiscount As Decimal, totalPromotionPrice As Decimal, totalSalePrice As Decimal
        Dim MemberFirstPrice As Decimal
        Dim orderFontColor As Color
        Dim priceAfterProductSet As Decimal
        Dim order As Data_OrderDetail
        totalCVDiscount = 0
        totalOrder = 0
        totalPriceBefSalePrice = 0
        totalTotalPrice = 0
        totalPromotionPrice = 0
        totalSalePrice = 0
        For Each order In _transDetail.OrderList
            ' Cancelled and trashed orders are neither shown nor counted in any total.
            Select Case order.iOrderStatus
                Case OrderDetail_StatusType_Cancel, OrderDetail_StatusType_Trash
                    showFlag = False
                Case Else
                    showFlag = True
            End Select
            If showFlag Then
                drows = tOrder.Select("OrderID = " & order.iOrderID)
                strPromotionName = ""
                MemberFirstPrice = 0
                ' An order with no row in tOrder shows no discount and its own fTotalPrice as the
                ' sale price.
                If drows.Length = 0 Then
                    orderPromotionPrice = 0
                    orderTotalPrice = order.fTotalPrice
                Else
                    ' For Redeemvoucher, CouponDiscount is added into the other-discount figure
                    ' and the coupon column stays empty. For the other types it gets its own
                    ' column and feeds the Sub Total through MemberFirstPrice.
                    Select Case _discountType
                        Case DiscountType.Coupon
                            orderPromotionPrice = drows(0)("MemberDiscount") + drows(0)("StaffDiscount") + drows(0)("PricePromotionDiscount") + drows(0)("EachProductOtherDiscount") + drows(0)("OtherPercentDiscount")
                            strPromotionName = Format(drows(0)("CouponDiscount"), StringFormat_Price)
                            MemberFirstPrice = drows(0)("CouponDiscount")
                        Case DiscountType.Redeemvoucher
                            orderPromotionPrice = drows(0)("CouponDiscount") + drows(0)("MemberDiscount") + drows(0)("StaffDiscount") + drows(0)("PricePromotionDiscount") + drows(0)("EachProductOtherDiscount") + drows(0)("OtherPercentDiscount")
                        Case Else
                            orderPromotionPrice = drows(0)("MemberDiscount") + drows(0)("StaffDiscount") + drows(0)("PricePromotionDiscount") + drows(0)("EachProductOtherDiscount") + drows(0)("OtherPercentDiscount")
                            strPromotionName = Format(drows(0)("CouponDiscount"), StringFormat_Price)
                            MemberFirstPrice = drows(0)("CouponDiscount")
                    End Select
                    ' The sale price column is CalculatePrice plus VoucherDiscount. For example,
                    ' 80 and 20 show 100. The VoucherDiscount figures are also summed to decide
                    ' whether promotion lines are shown.
                    orderTotalPrice = drows(0)("CalculatePrice") + drows(0)("VoucherDiscount")
                    totalCVDiscount += drows(0)("VoucherDiscount")
                End If
                ' When the discount is calculated from the original price, the total column is
                ' amount times retail price per unit, for example 2 × 45 = 90. Otherwise it is
                ' fTotalPrice.
                Select Case _transDetail.TransactionDiscountDetail.CalculateDiscountFrom
                    Case enuInputCV_CalculateDiscountBy.OriginalPrice
                        priceAfterProductSet = CDec(order.fAmount * order.fRetailPricePerUnit)
                    Case Else
                        priceAfterProductSet = order.fTotalPrice
                End Select
                ' Orders already submitted or printed are shown in blue, all others in black.
                Select Case order.iOrderStatus
                    Case OrderDetail_StatusType_Submited, OrderDetail_StatusType_PrintedBill, OrderDetail_StatusType_PrintedJobOrderNewPaid
                        orderFontColor = Color.Blue
                    Case Else
                        orderFontColor = Color.Black
                End Select
                ' The order ID goes into the last sub-item. Summary lines use -1 there.
                InsertDataIntoListview(GetDisplayProductNameFromData_OrderDetail(clsVariable, order), Format(order.fAmount, StringFormat_Amount), Format(priceAfterProductSet, StringFormat_Price), Format(orderPromotionPrice, StringFormat_Price), strPromotionName, Format(orderTotalPrice, StringFormat_Price), order.iOrderID, orderFontColor)
                totalOrder = totalOrder + order.fAmount
                totalPriceBefSalePrice += priceAfterProductSet
                totalPromotionPrice += orderPromotionPrice
                ' Holds the sum of CouponDiscount across orders, which is always 0 for
                ' Redeemvoucher, and is shown in the coupon column of the Sub Total line.
                totalTotalPrice += MemberFirstPrice
                totalSalePrice += orderTotalPrice
            End If
        Next
        orderFontColor = Color.Blue
        ' A blank line separates the orders from the Sub Total.
        InsertDataIntoListview("", "", "", "", "", "", -1, orderFontColor)
        InsertDataIntoListview(POSLanguageFunction.GetLanguageText(enuLanguagePage.SubTotal, 32, "Sub Total"), Format(totalOrder, StringFormat_Amount), Format(totalPriceBefSalePrice, StringFormat_Price), Format(totalPromotionPrice, StringFormat_Price), Format(totalTotalPrice, StringFormat_Price), Format(totalSalePrice, StringFormat_Price), -1, orderFontColor)
        'display promotions
        orderFontColor = Color.Black
        ' Promotion lines appear only if some order carried a voucher discount. Only Receive-type
        ' promotions are printed, with their amount negated.
        If totalCVDiscount <> 0 Then
            InsertDataIntoListview("", "", "", "", "", "", -1, orderFontColor)
            Dim dVoucher As Data_DiscountSummaryByPromotionName
            'แถม Bonus Product แล้วได้เป็น Coupon
            For Each dVoucher In _transDetail.TransactionSummary.SummaryByPromotionNameList
                If dVoucher.PromotionTypeID = enuPromotionType.Receive Then
                    InsertDataIntoListview(dVoucher.PromotionName, "", "", "", "", Format(dVoucher.PromotionDiscountPrice * -1, StringFormat_Price), -1, orderFontColor)
                End If
            Next
        End If
        'ส่วนลดอื่นๆ
        If _transDetail.TransactionDiscountDetail.OtherAmountDiscount > 0 Then
            InsertDataIntoListview("", "", "", "", "", "", -1, orderFontColor)
            InsertDataIntoListview(POSLanguageFunction.GetLanguageText(enuLanguagePage.SubTotal, 5, "ส่วนลดอื่นๆ"), "", "", "", "", Format(_transDetail.TransactionDiscountDetail.OtherAmountDiscount * -1, StringFormat_Price), -1, orderFontColor)
        End If
        'Service+VAT1
        If POSShopProperty("DisplayReceiptVATableType") = prPOSShopPropertyString.DisplayReceiptVATableType_Old Then
            If _transDetail.TransactionSummary.ServiceCharge.fServiceChargeWithoutVAT > 0 Then
                strPromotionName = POSLanguageFunction.GetLanguageText(enuLanguagePage.SubTotal, 6, "Service charge") & " " & Format(POSServiceCharge, StringFormat_Percent) & "%"
                InsertDataIntoListview(strPromotionName, "", "", "", "", Format(_transDetail.TransactionSummary.ServiceCharge.fServiceChargeWithoutVAT, StringFormat_Price), -1, orderFontColor)
            End If
            If _transDetail.TransactionSummary.fOtherIncomeSummary > 0 Then
                ' A single other-income item is shown under its own name; two or more are grouped
                ' under one generic caption.
                If _transDetail.OtherIncomeList.Count = 1 Then
                    strPromotionName = _transDetail.OtherIncomeList(0).IncomeDisplayName
                Else
                    strPromotionName = POSLanguageFunction.GetLanguageText(enuLanguagePage.PayBill_Cash, 44, "ค่าอื่น ๆ")
                End If
                InsertDataIntoListview(strPromotionName, "", "", "", "", Format(_transDetail.TransactionSummary.fOtherIncomeSummary, StringFormat_Price), -1, orderFontColor)
            End If
            'ภาษีมูลค่าเพิ่ม, ค่าอื่นๆ (ที่ผ่าน VAT) 
            MemberFirstPrice = _transDetail.TransactionSummary.ServiceCharge.fServiceChargeExcludeVAT + _transDetail.TransactionSummary.TransactionProductVAT.fPriceExcludeVAT + _transDetail.TransactionSummary.fOtherIncomeSummaryVAT
            If MemberFirstPrice > 0 Then
                strPromotionName = POSLanguageFunction.GetLanguageText(enuLanguagePage.SubTotal, 7, "VAT") & " " & Format(POSShopVAT, StringFormat_Percent) & "%"
                InsertDataIntoListview(strPromotionName, "", "", "", "", Format(MemberFirstPrice, StringFormat_Price), -1, orderFontColor)
            End If
        Else
            '(รวม VAT แล้ว)
            If _transDetail.TransactionSummary.ServiceCharge.fServiceChargePrice > 0 Then
                strPromotionName = POSLanguageFunction.GetLanguageText(enuLanguagePage.SubTotal, 8, "Service charge(รวม VAT แล้ว)") & " " & Format(POSServiceCharge, StringFormat_Percent) & "%"
                InsertDataIntoListview(strPromotionName, "", "", "", "", Format(_transDetail.TransactionSummary.ServiceCharge.fServiceChargePrice, StringFormat_Price), -1, orderFontColor)
            End If
            If _transDetail.TransactionSummary.fOtherIncomeSummary > 0 Then
                If _transDetail.OtherIncomeList.Count = 1 Then
                    strPromotionName = _transDetail.OtherIncomeList(0).IncomeDisplayName
                Else
                    strPromotionName = POSLanguageFunction.GetLanguageText(enuLanguagePage.PayBill_Cash, 44, "ค่าอื่น ๆ")
                End If
                InsertDataIntoListview(strPromotionName, "", "", "", "", Format(_transDetail.TransactionSummary.fOtherIncomeSummary + _transDetail.TransactionSummary.fOtherIncomeSummaryVAT, StringFormat_Price), -1, orderFontColor)
            End If
            'ภาษีมูลค่าเพิ่ม, ค่าอื่นๆ (ที่ผ่าน VAT) 
            If _transDetail.TransactionSummary.TransactionProductVAT.fPriceExcludeVAT > 0 Then
                strPromotionName = POSLanguageFunction.GetLanguageText(enuLanguagePage.SubTotal, 9, "Exl. VAT") & " " & Format(POSShopVAT, StringFormat_Percent) & "%"
                InsertDataIntoListview(strPromotionName, "", "", "", "", Format(_transDetail.TransactionSummary.TransactionProductVAT.fPriceExcludeVAT, StringFormat_Price), -1, orderFontColor)
            End If
        End If
        ' Exempt VAT is shown whenever it is non-zero, in either VAT display mode.
        If _transDetail.TransactionSummary.fExemptVAT <> 0 Then
            strPromotionName = POSLanguageFunction.GetLanguageText(enuLanguagePage.SubTotal, 35, "Exempt VAT")
            InsertDataIntoListview(strPromotionName, "", "", "", "", Format(_transDetail.TransactionSummary.fExemptVAT, StringFormat_Price), -1, orderFontColor)
        End If
        InsertDataIntoListview("", "", "", "", "", "", -1, orderFontColor)
        Dim tmpAmt As Decimal
        orderFontColor = Color.Red
        strPromotionName = POSLanguageFunction.GetLanguageText(enuLanguagePage.Total, 10, "ราคารวมทั้งหมด")
        ' The grand total line is drawn in red.
        InsertDataIntoListview(strPromotionName, "", "", "", "", Format(_transDetail.TransactionSummary.fGrandTotalPrice, StringFormat_Price), -1, orderFontColor)

        orderFontColor = Color.Black
        ' The promotion summary puts each promotion's discount in the total price column and ends
        ' with their sum.
        If _transDetail.TransactionSummary.SummaryByPromotionNameList.Count > 0 Then
            InsertDataIntoListview("", "", "", "", "", "", -1, orderFontColor)
            strPromotionName = POSLanguageFunction.GetLanguageText(enuLanguagePage.Total, 16, "สรุปโปรโมชั่น")
            InsertDataIntoListview(strPromotionName, "", "", "", "", "", -1, orderFontColor)
            tmpAmt = 0
            Dim dVoucher As Data_DiscountSummaryByPromotionName
            For Each dVoucher In _transDetail.TransactionSummary.SummaryByPromotionNameList
                strPromotionName = dVoucher.PromotionDiscountPrice
                InsertDataIntoListview(dVoucher.PromotionName, "", Format(dVoucher.PromotionDiscountPrice, StringFormat_Price), "", "", "", -1, orderFontColor)
                tmpAmt = tmpAmt + dVoucher.PromotionDiscountPrice
            Next
            strPromotionName = POSLanguageFunction.GetLanguageText(enuLanguagePage.Total, 17, "รวมส่วนลด")
            InsertDataIntoListview(strPromotionName, "", Format(tmpAmt, StringFormat_Price), "", "", "", -1, orderFontColor)
        End If
        ' The label shows the same grand total as the red line above it.
        lblSalePrice.Text = Format(_transDetail.TransactionSummary.fGrandTotalPrice, StringFormat_Price)
    End Sub
    ''' <summary>
    ''' The item's own text stays empty, so the seven sub-items take positions 1 to 7, matching the
    ''' POS_ listview constants.
    ''' </summary>
    Private Sub InsertDataIntoListview(ByVal productName As String, ByVal amount As String, ByVal totalPrice As String, ByVal otherDiscount As String, ByVal cvDiscount As String, ByVal salePrice As String, ByVal orderID As Integer, ByVal itemColor As System.Drawing.Color)
        Dim lvwItem As New ListViewItem
        lvwItem.SubItems.Add(productName)
        lvwItem.SubItems.Add(amount)
        lvwItem.SubItems.Add(totalPrice)
        lvwItem.SubItems.Add(otherDiscount)
        lvwItem.SubItems.Add(cvDiscount)
        lvwItem.SubItems.Add(salePrice)
        lvwItem.SubItems.Add(CStr(orderID))
        lvwItem.ForeColor = itemColor
        lvwDisplayOrderDetail.Items.Add(lvwItem)
    End Sub
    '**********************************************************************
    'key pad event
    '**********************************************************************

    Private Sub cmdKeyPadOne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadOne.Click
        ' Each digit key replaces the current selection, or inserts at the caret, in whichever box
        ' txtTarget points to.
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
    ''' Removes the last character of the text, wherever the caret is. An empty box is left as it
    ''' is.
    ''' </summary>
    Private Sub cmdKeyPadBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadBack.Click
        If txtTarget.Text <> "" Then
            txtTarget.Text = Mid(txtTarget.Text, 1, Len(txtTarget.Text) - 1)
        End If
    End Sub
    ''' <summary>
    ''' Clears only the box the keypad currently points to.
    ''' </summary>
    Private Sub cmdKeyPadClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadClear.Click
        txtTarget.Text = ""
    End Sub

End Class
