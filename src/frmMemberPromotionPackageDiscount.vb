' Shows a member's promotion packages for the current sale and lets the cashier apply or cancel
' each coupon or voucher line in a package. Packages come from MemberPromotionPackageModule when
' the form loads. Picking one in the combo fills the detail grid, and the button column of each
' grid row leads to a use path or a cancel path. Each path recalculates the sale's discount,
' writes the package, component and detail rows in one serializable MySQL transaction, and then
' updates the in-memory objects and the grid row. When the package feature flag is 2, the packages
' touched during the session are collected and sent on as the form closes.
Imports System.Windows.Forms
Imports POSTypeClass
Imports System.Drawing
Imports POSMySQL
Imports clsAdjustFormAndControl.AdjustForm
Imports FrontUtil
Imports POSBitSlot.BitSlot

Imports POSCAsianFeature.POSCAsianFeature
Imports pRoMiSeUtil.pRoMiSeUtil
Imports POSAuthorizeAndMessageModule
Imports POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage
Imports POSDBSQLFront
Imports POSDBSQLFront.POSUtilSQL

Imports POSCreateCouponVoucherNo.POSCreateCouponVoucherNoModule
Imports POSManagePTTFeature.POSPTTModule
Imports POSMySQL.POSUtilitySQL

Imports FrontCenterObjectLib.FrontCenterFunctionLib
Imports POSMySQL.InsertDataSQL
Imports POSRedeemPoint

Imports MySql.Data.MySqlClient

''' <summary>
''' Dialog opened for one sale and one member; the caller reads IsUpdateData and TransactionDetail
''' afterwards to see whether the sale's discounts changed.
''' </summary>
Friend Class frmMemberPromotionPackageDiscount
    Private _memberID As Integer
    Private _memberCode As String
    Private _memberName As String

    ''' <summary>
    ''' The sale being edited; the use and cancel paths change its coupon and voucher lists and
    ''' recalculate its discount in place.
    ''' </summary>
    Private _transDetail As Data_TransactionDetail

    ''' <summary>
    ''' Set to True after each use or cancel that commits, and reset to False in Load.
    ''' </summary>
    Private _isUpdateData As Boolean

    Private clsVariable As ClassGlobalVariable

    ''' <summary>
    ''' Design-time size, scaled to the screen resolution in the constructor.
    ''' </summary>
    Private Const FORM_WIDTH As Integer = 928
    Private Const FORM_HEIGHT As Integer = 628

    ''' <summary>
    ''' Grid column indexes. Column 0 is a blank cell, so these match the order in which
    ''' InsertDataIntoTableListview adds cells.
    ''' </summary>
    Private Const POSITION_COUPONVOUCHERNAMAE As Integer = 1
    Private Const POSITION_USEDATE As Integer = 2
    Private Const POSITION_USESHOPNAME As Integer = 3
    Private Const POSITION_USEDISCOUNT As Integer = 4

    ''' <summary>
    ''' Packages for this member in combo order: combo index N is promoPackageList(N), and
    ''' UseOrCancelPromotionPackageDiscount relies on that.
    ''' </summary>
    Private promoPackageList As List(Of MemberPromotionPackage_Data)

    ''' <summary>
    ''' Package IDs changed in this session, without duplicates, sent to HQ on close. Load sets it
    ''' to an empty array so that its Length is 0 rather than Nothing.
    ''' </summary>
    Private sendMemberPackageID() As String

    Public ReadOnly Property IsUpdateData() As Boolean
        Get
            IsUpdateData = _isUpdateData
        End Get
    End Property

    Public ReadOnly Property TransactionDetail() As Data_TransactionDetail
        Get
            TransactionDetail = _transDetail
        End Get
    End Property

    ''' <summary>
    ''' Resizes the form and its controls before the labels are set, then stores the sale and member
    ''' data that Load displays.
    ''' </summary>
    Public Sub New(ByVal clsGlobalVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, _
                   ByVal memberID As Integer, ByVal memberCode As String, ByVal memberName As String)
        InitializeComponent()

        Me.BackColor = Color.Lavender

        clsVariable = clsGlobalVariable

        Dim formSize As New Size(FORM_WIDTH, FORM_HEIGHT)

        Me.Size = AdjustSizeByScreenResolution(formSize)
        AdjustControlByScreenResolution(Me)

        _transDetail = transDetail
        _memberID = memberID
        _memberCode = memberCode
        _memberName = memberName

        ' Labels are filled here rather than in Load, so their text is already in place before the
        ' form is first shown.
        Call SetTextInControl()
    End Sub

    ''' <summary>
    ''' Clears the change flag and the send list for this session, then fills the member boxes and
    ''' the package combo.
    ''' </summary>
    Private Sub frmMemberPromtoionPackageDiscount_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        _isUpdateData = False

        ReDim sendMemberPackageID(-1)

        txtMemberCode.Text = _memberCode
        txtMemberName.Text = _memberName

        ' Setting the combo's SelectedIndex inside this call raises SelectedIndexChanged, which
        ' fills the detail grid for the first package.
        Call LoadPromotionPackageListIntoCombo()
    End Sub

    ''' <summary>
    ''' Sends the collected package IDs once per session, however many use and cancel actions came
    ''' before.
    ''' </summary>
    Private Sub frmMemberPromtoionPackageDiscount_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        If clsUtilData.POSMemberPromotionPackageFeature = 2 Then
            Call SendPromotionPackageToHQDB()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the package list and combo from the member's current packages as of the POS date,
    ''' taking the sale into account.
    ''' </summary>
    Private Sub LoadPromotionPackageListIntoCombo()
        promoPackageList = MemberPromotionPackageModule.RefreshPromotionPackageForThisMember(clsVariable, _memberID, clsUtilData.POSCurrentDate, _transDetail)

        cboPromotionPackage.Items.Clear()

        Dim promoPackage As MemberPromotionPackage_Data

        For Each promoPackage In promoPackageList
            cboPromotionPackage.Items.Add(promoPackage.DisplayName)
        Next

        ' With no packages the combo is disabled and no index is selected, so the detail grid and
        ' date boxes stay empty.
        If promoPackageList.Count = 0 Then
            cboPromotionPackage.Enabled = False
        Else
            cboPromotionPackage.Enabled = True
            cboPromotionPackage.SelectedIndex = 0
        End If
    End Sub

    ''' <summary>
    ''' Also fires during loading when LoadPromotionPackageListIntoCombo selects index 0.
    ''' </summary>
    Private Sub cboPromotionPackage_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboPromotionPackage.SelectedIndexChanged
        Call DisplayPromotionPackageDetail(cboPromotionPackage.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Shows the package dates and remark, then adds one grid row per package detail in list order,
    ''' so that grid row N is PackageDetailList(N).
    ''' </summary>
    Private Sub DisplayPromotionPackageDetail(ByVal selIndex As Integer)
        Dim promoPackage As MemberPromotionPackage_Data

        promoPackage = promoPackageList.Item(selIndex)

        Dim promoDetail As MemberPromotionPackageDetail_Data
        Dim retBoolean As Boolean
        Dim displayDateString As String

        ' Date.MinValue marks a missing date and is shown as an empty box rather than a formatted
        ' minimum date.
        If promoPackage.FromDate = Date.MinValue Then
            displayDateString = ""
        Else
            displayDateString = FormatDateTimeForDisplay(promoPackage.FromDate, clsUtilData.StringFormat_Date, clsUtilData.CurrentCultureString)
        End If
        txtPackageStartDate.Text = displayDateString

        If promoPackage.ToDate = Date.MinValue Then
            displayDateString = ""
        Else
            displayDateString = FormatDateTimeForDisplay(promoPackage.ToDate, clsUtilData.StringFormat_Date, clsUtilData.CurrentCultureString)
        End If
        txtPackageEndDate.Text = displayDateString

        txtPackageNote.Text = promoPackage.Remark

        Me.xptDisplayPackageDetail.TableModel.Rows.Clear()

        ' For used lines, the grid shows the use time, and the line can be cancelled only if this
        ' same sale used it.
        For Each promoDetail In promoPackage.PackageDetailList
            If promoDetail.PackageStatus = POSMemberPromotionPackageStatusIsUse Then
                If promoDetail.UseDateTime = Date.MinValue Then
                    displayDateString = ""
                Else
                    displayDateString = FormatDateTimeForDisplay(promoDetail.UseDateTime, clsUtilData.StringFormat_DateTime, clsUtilData.CurrentCultureString)
                End If

                ' A line counts as this sale's only when both the transaction ID and the computer
                ' ID match. For example, the same transaction ID from another computer leaves the
                ' Cancel button off.
                If promoDetail.TransactionID = _transDetail.TransactionID And promoDetail.ComputerID = _transDetail.ComputerID Then
                    retBoolean = True
                Else
                    retBoolean = False
                End If
            Else
                ' Unused lines show no date and are never marked as cancellable, so their button
                ' shows Use instead.
                displayDateString = ""
                retBoolean = False
            End If

            InsertDataIntoTableListview(promoDetail.VoucherTypeName, displayDateString, promoDetail.UseShopName, promoDetail.PackageStatus, retBoolean)
        Next
    End Sub

    ''' <summary>
    ''' Adds a row of five cells (blank, name, use date, shop, button) whose indexes match the
    ''' POSITION_ constants.
    ''' </summary>
    Private Sub InsertDataIntoTableListview(ByVal couponVoucherName As String, ByVal useDate As String, ByVal useShopName As String, ByVal packageStatus As Integer, ByVal isCanCancelDiscount As Boolean)
        Dim insertRow As New XPTable.Models.Row

        insertRow.Cells.Add(New XPTable.Models.Cell(""))

        insertRow.Cells.Add(New XPTable.Models.Cell(couponVoucherName))
        insertRow.Cells.Add(New XPTable.Models.Cell(useDate))
        insertRow.Cells.Add(New XPTable.Models.Cell(useShopName))

        insertRow.Cells.Add(New XPTable.Models.Cell(""))

        ' Three cases: used by this sale gives an enabled Cancel; used elsewhere gives a disabled,
        ' blank button; any other status gives an enabled Use.
        If packageStatus = POSMemberPromotionPackageStatusIsUse Then
            If isCanCancelDiscount = True Then
                insertRow.Cells(4).Enabled = True
                insertRow.Cells(4).Text = POSLanguageFunction.GetLanguageText(MultiLanguageFormID.frmMemberPromotionPackageDiscountFormID, 15, "ยกเลิก")
            Else
                insertRow.Cells(4).Enabled = False
                insertRow.Cells(4).Text = ""
            End If
        Else
            insertRow.Cells(4).Enabled = True
            insertRow.Cells(4).Text = POSLanguageFunction.GetLanguageText(MultiLanguageFormID.frmMemberPromotionPackageDiscountFormID, 14, "Use")
        End If

        Me.xptDisplayPackageDetail.TableModel.Rows.Add(insertRow)
    End Sub

    ''' <summary>
    ''' Each text is looked up by its number under this form's language ID, and the given default is
    ''' used when no translation is found.
    ''' </summary>
    Private Sub SetTextInControl()
        txtColCouponName.Text = POSLanguageFunction.GetLanguageText(MultiLanguageFormID.frmMemberPromotionPackageDiscountFormID, 1, "ชื่อ Voucher/ คูปอง")
        txtColUseDate.Text = POSLanguageFunction.GetLanguageText(MultiLanguageFormID.frmMemberPromotionPackageDiscountFormID, 2, "วันที่ใช้")
        txtColUseShop.Text = POSLanguageFunction.GetLanguageText(MultiLanguageFormID.frmMemberPromotionPackageDiscountFormID, 3, "ร้านที่ใช้")
        cmdColUsePromotion.Text = ""

        cmdCancel.Text = POSLanguageFunction.GetLanguageText(MultiLanguageFormID.frmMemberPromotionPackageDiscountFormID, 4, "Close")

        lblMemberCode.Text = POSLanguageFunction.GetLanguageText(MultiLanguageFormID.frmMemberPromotionPackageDiscountFormID, 5, "รหัสสมาชิก :")
        lblMemberName.Text = POSLanguageFunction.GetLanguageText(MultiLanguageFormID.frmMemberPromotionPackageDiscountFormID, 6, "ชื่อ-นามสกุล :")
        lblPromotionPackage.Text = POSLanguageFunction.GetLanguageText(MultiLanguageFormID.frmMemberPromotionPackageDiscountFormID, 7, "Promotion :")

        grbPromotionPackageDetail.Text = POSLanguageFunction.GetLanguageText(MultiLanguageFormID.frmMemberPromotionPackageDiscountFormID, 8, "Package Detail")

        lblPackageStartDate.Text = POSLanguageFunction.GetLanguageText(MultiLanguageFormID.frmMemberPromotionPackageDiscountFormID, 9, "วันที่เริ่มต้น  :")
        lblPackageEndDate.Text = POSLanguageFunction.GetLanguageText(MultiLanguageFormID.frmMemberPromotionPackageDiscountFormID, 10, "วันที่สิ้นสุด :")
        lblPackageNote.Text = POSLanguageFunction.GetLanguageText(MultiLanguageFormID.frmMemberPromotionPackageDiscountFormID, 11, "หมายเหตุ :")

        lblHeader.Text = POSLanguageFunction.GetLanguageText(MultiLanguageFormID.frmMemberPromotionPackageDiscountFormID, 12, "ชุดส่วนลดที่สมาชิกสามารถใช้ได้")

        Me.Text = POSLanguageFunction.GetLanguageText(MultiLanguageFormID.frmMemberPromotionPackageDiscountFormID, 13, "ส่วนลดจาก Package Promotion ")
    End Sub

    ''' <summary>
    ''' Works on the package currently selected in the combo and on the detail at the clicked row,
    ''' since row indexes follow PackageDetailList order.
    ''' </summary>
    Private Sub UseOrCancelPromotionPackageDiscount(ByVal packageDetailIndex As Integer)
        Dim promoPackage As MemberPromotionPackage_Data

        promoPackage = promoPackageList.Item(cboPromotionPackage.SelectedIndex)

        ' Unused lines go to the use path. Used lines are cancelled only when this sale's
        ' transaction and computer IDs match, so clicks on lines used elsewhere do nothing.
        If promoPackage.PackageDetailList.Item(packageDetailIndex).PackageStatus = POSMemberPromotionPackageStatusNotUse Then
            Call CheckValidDataAndUsePromotionPackageDetail(promoPackage, packageDetailIndex)
        Else
            If promoPackage.PackageDetailList.Item(packageDetailIndex).TransactionID = _transDetail.TransactionID And promoPackage.PackageDetailList.Item(packageDetailIndex).ComputerID = _transDetail.ComputerID Then
                Call CancelUsePromotionPackageDetail(promoPackage, packageDetailIndex)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Only the button column (index 4) acts; clicks in other columns are ignored.
    ''' </summary>
    Private Sub xptDisplayPackageDetail_CellButtonClicked(ByVal sender As Object, ByVal e As XPTable.Events.CellButtonEventArgs) Handles xptDisplayPackageDetail.CellButtonClicked
        Dim selectColIndex As Integer = e.Column

        If selectColIndex = POSITION_USEDISCOUNT Then
            Call UseOrCancelPromotionPackageDiscount(e.Cell.Row.Index)
        End If
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Use path: the line is applied to the sale, the discount is recalculated, the package is
    ''' saved, and only after a commit are the usage fields and grid row updated.
    ''' </summary>
    Private Sub CheckValidDataAndUsePromotionPackageDetail(ByVal promoPackage As MemberPromotionPackage_Data, ByVal detailIndex As Integer)
        ' Stops at once, with nothing changed, when the sale does not allow this discount
        ' operation.
        If CanUseThisDiscountFunction(clsVariable, _transDetail, False, ManageOrderOperation.AddMemberPromotionPackageDiscount) = False Then
            Exit Sub
        End If


        Dim vouConID As Integer
        Dim index As Integer
        Dim usePackageIndex As Integer = 0

        With promoPackage

            ' Counts the lines that will be used once this one is: those already used, plus
            ' detailIndex. For example, with 3 lines, 2 of them used, and using the third, the
            ' count is 3, which equals Count, so the package is later marked fully used.
            For index = 0 To .PackageDetailList.Count - 1
                If .PackageDetailList(index).PackageStatus = POSMemberPromotionPackageStatusIsUse Then
                    usePackageIndex += 1
                Else
                    If index = detailIndex Then
                        usePackageIndex += 1
                    End If
                End If
            Next

            ' The sale's coupons and vouchers as they stand, given back if the writes below fail.
            Dim couponsBefore As New List(Of CouponDetail_Data)(_transDetail.TransactionDiscountDetail.CouponDetailList)
            Dim vouchersBefore As New List(Of VoucherDetail_Data)(_transDetail.TransactionDiscountDetail.VoucherDetailList)

            ' Loads the coupon or voucher for this detail into the sale and returns its kind in
            ' vouConID. A False result leaves without any database write.
            If RetrieveVoucherOrCouponPromotionDetailFromMemberPromotionPackage(clsVariable, _transDetail, _memberID, "", detailIndex, promoPackage, vouConID) = False Then
                Exit Sub
            End If

            Dim errMsg As String = ""

            ' 4 recalculates as a package coupon discount and 5 as a package manual voucher
            ' discount. Any other value skips recalculation but still saves.
            Select Case vouConID
                Case 4
                    If CalculateDiscountForNormalTransaction(clsVariable, _transDetail, DiscountType.CalNormalMemberPromotionPackageDiscount, True, errMsg) = False Then
                        POSFrontAuthorizeAndMessage.MessageDialog(errMsg, POSLanguageFunction.GetLanguageText(MultiLanguageFormID.frmCalculateFormID, 22, "Error"), MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If

                Case 5
                    If CalculateDiscountForNormalTransaction(clsVariable, _transDetail, DiscountType.CalNormalMemberPromotionPackageManualVoucherDiscount, True, errMsg) = False Then
                        POSFrontAuthorizeAndMessage.MessageDialog(errMsg, POSLanguageFunction.GetLanguageText(MultiLanguageFormID.frmCalculateFormID, 22, "Error"), MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
            End Select

            ' The status is set before UpdateNoUseVoucher, so the use count recomputed for the
            ' voucher type includes this line. The catch block reverses both in the same order.
            .PackageDetailList(detailIndex).PackageStatus = POSMemberPromotionPackageStatusIsUse

            .UpdateNoUseVoucher(.PackageDetailList(detailIndex).VoucherTypeID)

            ' One server timestamp is used for every row written here and for the displayed use
            ' time, so all of them agree.
            Dim updateDate As Date = GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
            Dim dateStr As String = FormatDateTimeForMySQL(updateDate)

            ' Every write below goes through this transaction, so the header, components, detail
            ' and all-used flag are committed or rolled back together.
            Dim mySqlTran As MySqlTransaction = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)
            Dim errStr As String
            Dim packageComponent As MemberPromotionPackageComponent_Data

            Try
                'ถ้ายังไม่เคยบันทึกใน DB
                If .IsInDB = False Then
                    Dim fromDateStr As String
                    Dim toDateStr As String
                    Dim dateNULL As Date

                    ' A package with no start or end date is stored with wide bounds (1 Jan 2000
                    ' to 31 Dec 9999) so that the date columns are always filled.
                    If .FromDate = Date.MinValue Then
                        dateNULL = New Date(2000, 1, 1)
                        fromDateStr = FormatDateForMySQL(dateNULL)
                    Else
                        fromDateStr = FormatDateForMySQL(.FromDate)
                    End If

                    If .ToDate = Date.MinValue Then
                        dateNULL = New Date(9999, 12, 31)
                        toDateStr = FormatDateForMySQL(dateNULL)
                    Else
                        toDateStr = FormatDateForMySQL(.ToDate)
                    End If

                    ' First save of this package: the header and every component are inserted
                    ' under the same PackageID.
                    PromoPackageSQL.AddNewPromotionPackage(clsVariable.POSDBUtil, clsVariable.POSConn, mySqlTran, .PackageID, _memberID, .PromotionPackageID, .IsMemberBirthDay, .ForBirthDayYear, _
                                                           fromDateStr, toDateStr, .DisplayName, .Remark, dateStr, clsUtilData.POSShopID)

                    For Each packageComponent In .PackageComponentList
                        'ทำการบันทึกค่าใหม่ในส่วน Stagging
                        PromoPackageSQL.AddNewPromotionPackageComponent(clsVariable.POSDBUtil, clsVariable.POSConn, mySqlTran, .PackageID, _
                                                                        CInt(packageComponent.VoucherTypeID), packageComponent.NoOfVoucher, _
                                                                        packageComponent.NoOfUseVoucher)
                    Next
                Else
                    ' Package already stored: only components flagged IsUpdateData are rewritten.
                    ' The flags are cleared after commit.
                    For Each packageComponent In .PackageComponentList
                        If packageComponent.IsUpdateData = True Then
                            'ทำการ Update ค่าใน Stagging
                            PromoPackageSQL.UpdatePromotionPackageComponent(clsVariable.POSDBUtil, clsVariable.POSConn, mySqlTran, .PackageID, _
                                                                            CInt(packageComponent.VoucherTypeID), packageComponent.NoOfVoucher, _
                                                                            packageComponent.NoOfUseVoucher)
                        End If
                    Next
                End If

                ' The detail row is inserted on its first use and updated afterwards, in both
                ' cases with this sale's IDs, the shop and the timestamp.
                If .PackageDetailList(detailIndex).IsInDB = False Then
                    'ใส่ข้อมูลใน Stagging Detail
                    PromoPackageSQL.AddNewPromotionPackageDetail(clsVariable.POSDBUtil, clsVariable.POSConn, mySqlTran, .PackageID, .PackageDetailList(detailIndex).DetailID, .PackageDetailList(detailIndex).VoucherTypeID, .PackageDetailList(detailIndex).VoucherID, .PackageDetailList(detailIndex).PriceGroupID, _transDetail.TransactionID, _transDetail.ComputerID, POSMemberPromotionPackageStatusIsUse, dateStr, clsUtilData.POSShopID, CStr(clsUtilData.POSShopProperty("ProductLevelName")), dateStr)
                Else
                    'ทำการ Update ใน Stagging Detail
                    PromoPackageSQL.UpdatePromotionPackageDetail(clsVariable.POSDBUtil, clsVariable.POSConn, mySqlTran, .PackageID, .PackageDetailList(detailIndex).DetailID, _transDetail.TransactionID, _transDetail.ComputerID, .PackageDetailList(detailIndex).VoucherID, .PackageDetailList(detailIndex).PriceGroupID, POSMemberPromotionPackageStatusIsUse, dateStr, clsUtilData.POSShopID, CStr(clsUtilData.POSShopProperty("ProductLevelName")), dateStr)
                End If

                ' Marks the whole package as used only when the count from the loop reaches the
                ' number of lines.
                If usePackageIndex = .PackageDetailList.Count Then
                    Call PromoPackageSQL.UpdateAlreadyUseAllInPackage(clsVariable.POSDBUtil, clsVariable.POSConn, mySqlTran, .PackageID, POSMemberPromotionPackageStatusIsUse, clsUtilData.POSShopID, dateStr)
                End If


                mySqlTran.Commit()
            Catch ex As Exception
                ' On failure, rolls back, logs with the transaction and computer IDs, shows the
                ' error and restores the in-memory status, the component's use count and the sale's
                ' coupons and vouchers, recalculated. The usage fields and row text below stay
                ' unchanged.
                mySqlTran.Rollback()
                errStr = "Update PromotionPackage Failed : TransactionID = " & _transDetail.TransactionID & ", ComputerID = " & _transDetail.ComputerID & " : " & ex.ToString

                POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, errStr)

                errStr = "Update PromotionPackage Failed : " & ex.ToString
                POSFrontAuthorizeAndMessage.MessageDialog(errStr, POSLanguageFunction.GetLanguageText(MultiLanguageFormID.frmCalculateFormID, 22, "Error"), MessageBoxIcon.Exclamation)

                .PackageDetailList(detailIndex).PackageStatus = POSMemberPromotionPackageStatusNotUse
                .UpdateNoUseVoucher(.PackageDetailList(detailIndex).VoucherTypeID)
                _transDetail.TransactionDiscountDetail.CouponDetailList.Clear()
                _transDetail.TransactionDiscountDetail.CouponDetailList.AddRange(couponsBefore)
                _transDetail.TransactionDiscountDetail.VoucherDetailList.Clear()
                _transDetail.TransactionDiscountDetail.VoucherDetailList.AddRange(vouchersBefore)
                ' After the lists are restored, the discount is recalculated with the first
                ' configured priority so that the sale's totals match the restored lists. Its
                ' result is not checked.
                CalculateDiscountForNormalTransaction(clsVariable, _transDetail, clsUtilData.CalculateDiscountPriority(0), True, errMsg)
                Exit Sub
            End Try
            'ถ้ามีการส่ง Data ไป HQDB แล้วทำการส่งค่าทั้งหมดไป
            If clsUtilData.POSMemberPromotionPackageFeature = 2 Then
                ' Reached only after a commit, so failed saves are never queued for HQ.
                Call AddPackageIDInSendPackageArrayForUpdateOnline(.PackageID)
            End If

            ' Later saves of this package take the update branch instead of inserting the header
            ' again.
            .IsInDB = True

            .PackageDetailList(detailIndex).IsInDB = True
            .PackageDetailList(detailIndex).TransactionID = _transDetail.TransactionID
            .PackageDetailList(detailIndex).ComputerID = _transDetail.ComputerID
            .PackageDetailList(detailIndex).UseShopID = clsUtilData.POSShopID
            .PackageDetailList(detailIndex).UseShopName = CStr(clsUtilData.POSShopProperty("ProductLevelName"))
            .PackageDetailList(detailIndex).UseDateTime = updateDate
            .PackageDetailList(detailIndex).IsUpdateData = True

            ' Clears component flags after a commit so that the next save rewrites only components
            ' changed since then.
            For Each packageComponent In .PackageComponentList
                packageComponent.IsUpdateData = False
            Next

            ' Grid row detailIndex is this detail's row (rows were added in list order), so only
            ' the date, shop and button text change, to the cancel label.
            Me.xptDisplayPackageDetail.TableModel.Rows.Item(detailIndex).Cells(POSITION_USEDATE).Text = FormatDateTimeForDisplay(updateDate, clsUtilData.StringFormat_DateTime, clsUtilData.CurrentCultureString)
            Me.xptDisplayPackageDetail.TableModel.Rows.Item(detailIndex).Cells(POSITION_USESHOPNAME).Text = CStr(clsUtilData.POSShopProperty("ProductLevelName"))
            Me.xptDisplayPackageDetail.TableModel.Rows.Item(detailIndex).Cells(POSITION_USEDISCOUNT).Text = POSLanguageFunction.GetLanguageText(MultiLanguageFormID.frmMemberPromotionPackageDiscountFormID, 15, "ยกเลิก")

            _isUpdateData = True
        End With
    End Sub

    ''' <summary>
    ''' Appends packageID once: a linear search skips duplicates; otherwise the array grows by one.
    ''' For example, Length 2 becomes Length 3 and the new ID goes at index 2.
    ''' </summary>
    Private Sub AddPackageIDInSendPackageArrayForUpdateOnline(ByVal packageID As String)
        Dim updateOnlineBefore As Boolean = False
        Dim index As Integer

        For index = 0 To sendMemberPackageID.Length - 1
            If sendMemberPackageID(index) = packageID Then
                updateOnlineBefore = True
                Exit For
            End If
        Next

        If updateOnlineBefore = False Then
            ReDim Preserve sendMemberPackageID(sendMemberPackageID.Length)
            sendMemberPackageID(sendMemberPackageID.Length - 1) = packageID
        End If
    End Sub

    ''' <summary>
    ''' Repeats the feature flag check and sends nothing when no package changed. errMessage is
    ''' filled by the call but not read here.
    ''' </summary>
    Private Sub SendPromotionPackageToHQDB()
        If clsUtilData.POSMemberPromotionPackageFeature = 2 Then
            If sendMemberPackageID.Length > 0 Then
                Dim errMessage As String = ""

                '***** Send memberPromotionPackage Variable from Branch to HQ Replication if Online
                Call POSRewardAndRedeemPoint.MemberPromotionPackage_SendPromotionPackageDataSetViaClsWebService(clsVariable.POSDBUtil, clsVariable.POSConn, sendMemberPackageID, errMessage)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Cancel path: the sale's matching coupon or voucher is removed, the discount is recalculated,
    ''' the detail is reset in the database, and only after a commit are the in-memory usage fields
    ''' and grid row cleared.
    ''' </summary>
    Private Sub CancelUsePromotionPackageDetail(ByVal promoPackage As MemberPromotionPackage_Data, ByVal detailIndex As Integer)
        If CanUseThisDiscountFunction(clsVariable, _transDetail, False, ManageOrderOperation.CancelMemberPromotionPackageDiscount) = False Then
            Exit Sub
        End If

        Dim ixd As Integer
        Dim useCount As Integer = 0

        With promoPackage
            ' Counts used lines plus detailIndex, as in the use path; nothing below reads
            ' useCount.
            For ixd = 0 To .PackageDetailList.Count - 1
                If .PackageDetailList(ixd).PackageStatus = POSMemberPromotionPackageStatusIsUse Then
                    useCount += 1
                Else
                    If ixd = detailIndex Then
                        useCount += 1
                    End If
                End If
            Next

            'มาใช้ถ้าเป็น Voucher แล้วให้แก้ Transaction ด้วย 
            'Cancel coupon / voucher by its reference in the transaction

            Dim referenceNo As String = MemberPromotionPackage_CreateReferenceNoForPromotionPackage(.PackageID, .PackageDetailList.Item(detailIndex).DetailID, _memberID, .PackageDetailList.Item(detailIndex).VoucherTypeID)

            Dim coupon As CouponDetail_Data
            Dim voucher As VoucherDetail_Data

            Dim errMsg As String = ""
            Dim loopIndex As Integer

            ' As in the use path, given back if the writes below fail.
            Dim couponsBefore As New List(Of CouponDetail_Data)(_transDetail.TransactionDiscountDetail.CouponDetailList)
            Dim vouchersBefore As New List(Of VoucherDetail_Data)(_transDetail.TransactionDiscountDetail.VoucherDetailList)

            ' TypeID 4 removes a coupon and 5 removes a voucher. Each requires IsReuse 5, the same
            ' voucher type and the reference number built from package, detail, member and voucher
            ' type.
            Select Case .PackageDetailList.Item(detailIndex).TypeID
                Case 4
                    'แก้ Transaction 
                    For loopIndex = 0 To _transDetail.TransactionDiscountDetail.CouponDetailList.Count - 1
                        coupon = _transDetail.TransactionDiscountDetail.CouponDetailList.Item(loopIndex)

                        If coupon.IsReuse = 5 And coupon.CouponTypeID = .PackageDetailList.Item(detailIndex).VoucherTypeID And coupon.ReferenceNo = referenceNo Then
                            ' Exit For follows the removal because the loop bound was fixed at the
                            ' start and the list is now one shorter. Only the first match is
                            ' removed.
                            _transDetail.TransactionDiscountDetail.CouponDetailList.RemoveAt(loopIndex)

                            ' If nothing matches, nothing is removed, but the discount is still
                            ' recalculated and the detail is still reset.
                            Exit For
                        End If
                    Next
                    'คำนวณใหม่
                    If CalculateDiscountForNormalTransaction(clsVariable, _transDetail, DiscountType.CalNormalMemberPromotionPackageDiscount, True, errMsg) = False Then
                        POSFrontAuthorizeAndMessage.MessageDialog(errMsg, POSLanguageFunction.GetLanguageText(MultiLanguageFormID.frmCalculateFormID, 22, "Error"), MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
                Case 5
                    For loopIndex = 0 To _transDetail.TransactionDiscountDetail.VoucherDetailList.Count - 1
                        voucher = _transDetail.TransactionDiscountDetail.VoucherDetailList.Item(loopIndex)

                        ' Same match rule as for coupons, applied to the sale's voucher list.
                        If voucher.IsReuse = 5 And voucher.VoucherTypeID = .PackageDetailList.Item(detailIndex).VoucherTypeID And voucher.ReferenceNo = referenceNo Then
                            _transDetail.TransactionDiscountDetail.VoucherDetailList.RemoveAt(loopIndex)

                            Exit For
                        End If
                    Next

                    If CalculateDiscountForNormalTransaction(clsVariable, _transDetail, DiscountType.CalNormalMemberPromotionPackageManualVoucherDiscount, True, errMsg) = False Then
                        POSFrontAuthorizeAndMessage.MessageDialog(errMsg, POSLanguageFunction.GetLanguageText(MultiLanguageFormID.frmCalculateFormID, 22, "Error"), MessageBoxIcon.Exclamation)
                        Exit Sub
                    End If
            End Select

            ' The status is cleared before the writes and set back to used if they fail, with the
            ' sale's coupons and vouchers.
            .PackageDetailList(detailIndex).PackageStatus = POSMemberPromotionPackageStatusNotUse
            .UpdateNoUseVoucher(.PackageDetailList(detailIndex).VoucherTypeID)

            ' Server time stamps the reset detail row and the package's used-all update.
            Dim dateStr As String = FormatDateTimeForMySQL(GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))
            ' The component, detail and package status writes commit or roll back together.
            Dim mySqlTran As MySqlTransaction = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)

            Dim packageComponent As MemberPromotionPackageComponent_Data
            Dim errStr As String

            Try
                ' Writes the component use counts changed by UpdateNoUseVoucher above, but only
                ' for components whose IsUpdateData is set.
                For Each packageComponent In .PackageComponentList
                    If packageComponent.IsUpdateData = True Then
                        'ทำการ Update ค่าใน Stagging
                        PromoPackageSQL.UpdatePromotionPackageComponent(clsVariable.POSDBUtil, clsVariable.POSConn, mySqlTran, .PackageID, _
                                                                        CInt(packageComponent.VoucherTypeID), packageComponent.NoOfVoucher, _
                                                                        packageComponent.NoOfUseVoucher)
                    End If
                Next

                'ทำการ Update ใน Stagging Detail
                PromoPackageSQL.UpdatePromotionPackageDetail(clsVariable.POSDBUtil, clsVariable.POSConn, mySqlTran, .PackageID, .PackageDetailList.Item(detailIndex).DetailID, 0, 0, 1, _
                                                             0, POSMemberPromotionPackageStatusNotUse, "NULL", 0, "", dateStr)
                ' Always clears the package's all-used mark, since after a cancel at least one
                ' line is unused.
                PromoPackageSQL.UpdateAlreadyUseAllInPackage(clsVariable.POSDBUtil, clsVariable.POSConn, mySqlTran, .PackageID, POSMemberPromotionPackageStatusNotUse, clsUtilData.POSShopID, dateStr)

                mySqlTran.Commit()
            Catch ex As Exception
                mySqlTran.Rollback()
                errStr = "Update PromotionPackage Failed : TransactionID = " & _transDetail.TransactionID & ", ComputerID = " & _transDetail.ComputerID & " : " & ex.ToString

                POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, errStr)

                errStr = "Update PromotionPackage Failed : " & ex.ToString
                POSFrontAuthorizeAndMessage.MessageDialog(errStr, POSLanguageFunction.GetLanguageText(MultiLanguageFormID.frmCalculateFormID, 22, "Error"), MessageBoxIcon.Exclamation)

                ' Sets the status back to used and recomputes the count, mirroring the change
                ' before the writes. Usage fields, grid text and _isUpdateData stay as they were.
                .PackageDetailList(detailIndex).PackageStatus = POSMemberPromotionPackageStatusIsUse
                .UpdateNoUseVoucher(.PackageDetailList(detailIndex).VoucherTypeID)
                _transDetail.TransactionDiscountDetail.CouponDetailList.Clear()
                _transDetail.TransactionDiscountDetail.CouponDetailList.AddRange(couponsBefore)
                _transDetail.TransactionDiscountDetail.VoucherDetailList.Clear()
                _transDetail.TransactionDiscountDetail.VoucherDetailList.AddRange(vouchersBefore)
                CalculateDiscountForNormalTransaction(clsVariable, _transDetail, clsUtilData.CalculateDiscountPriority(0), True, errMsg)
                Exit Sub
            End Try
            'ถ้ามีการส่ง Data ไป HQDB แล้วทำการส่งค่าทั้งหมดไป
            If clsUtilData.POSMemberPromotionPackageFeature = 2 Then
                Call AddPackageIDInSendPackageArrayForUpdateOnline(.PackageID)
            End If

            ' After commit, the in-memory usage fields are cleared to match the reset database
            ' row. The IsInDB flags stay True, since the rows still exist.
            .PackageDetailList(detailIndex).PriceGroupID = 0
            .PackageDetailList(detailIndex).TransactionID = 0
            .PackageDetailList(detailIndex).ComputerID = 0
            .PackageDetailList(detailIndex).UseShopID = 0
            .PackageDetailList(detailIndex).UseShopName = ""
            .PackageDetailList(detailIndex).UseDateTime = Date.MinValue
            .PackageDetailList(detailIndex).IsUpdateData = True

            ' As in the use path, component flags are cleared only after a commit.
            For Each packageComponent In .PackageComponentList
                packageComponent.IsUpdateData = False
            Next

            ' The row loses its date and shop and turns back into a Use button, which leads to the
            ' use path on the next click.
            Me.xptDisplayPackageDetail.TableModel.Rows.Item(detailIndex).Cells(POSITION_USEDATE).Text = ""
            Me.xptDisplayPackageDetail.TableModel.Rows.Item(detailIndex).Cells(POSITION_USESHOPNAME).Text = ""
            Me.xptDisplayPackageDetail.TableModel.Rows.Item(detailIndex).Cells(POSITION_USEDISCOUNT).Text = POSLanguageFunction.GetLanguageText(MultiLanguageFormID.frmMemberPromotionPackageDiscountFormID, 14, "Use")

            ' Tells the caller that the sale's discounts changed during this session.
            _isUpdateData = True
        End With
    End Sub
End Class
