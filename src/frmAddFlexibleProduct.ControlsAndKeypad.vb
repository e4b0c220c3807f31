' Sets up the captions of the form's labels, list columns and buttons, and limits typed input in
' txtAddAmount to digits, Enter and Backspace, with on-screen keypad buttons that feed the same
' box. Two checks guard adding a product from the flexible set, both keyed by a row index into
' dtProductInFlexibleSet. CheckProductInFlexibleCanOrderTogether asks the database whether that
' product clashes with items already picked in orderForFlexibleProductList or with active lines of
' _transDetail. CheckAndGetValidAddProductAmount turns the typed amount into the order amount, the
' amount counted against the group, and the per-unit amount, all returned ByRef. The Comment
' button edits comments for the selected list row, using the row's sub item 5 as the index into
' orderForFlexibleProductList.
Imports POSTypeClass
Imports FrontUtil
Imports pRoMiSeUtil
Imports FrontCenterObjectLib
Partial Class frmAddFlexibleProduct : Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Captions are applied first, then font settings.
    ''' </summary>
    Private Sub SetControlPropertyInForm()

        SetTextInControl()
        SetFontInControl()
    End Sub

    Private Sub SetFontInControl()

    End Sub

    Private Sub SetTextInControl()

        ' Each caption comes from POSLanguageFunction.GetLanguageText with a pair of numbers and
        ' an inline text; the item numbers do not follow the control order, for example 19 and 18
        ' near the end.
        lblAmountLeft.Text = POSLanguageFunction.GetLanguageText(6, 1, "จำนวนที่สามารถเพิ่มได้")
        lblInputAmount.Text = POSLanguageFunction.GetLanguageText(6, 2, "จำนวนที่เพิ่มไปแล้ว")
        lblFlexibleProductGroup.Text = POSLanguageFunction.GetLanguageText(6, 3, "กลุ่มสินค้า")
        chdProductName.Text = POSLanguageFunction.GetLanguageText(6, 4, "              ชื่อสินค้า")
        chdAmount.Text = POSLanguageFunction.GetLanguageText(6, 5, "จำนวน")
        chdPrice.Text = POSLanguageFunction.GetLanguageText(6, 6, "ราคาเพิ่ม")
        chdGroup.Text = POSLanguageFunction.GetLanguageText(6, 7, "    กลุ่มที่")
        lblFlexProductComment.Text = POSLanguageFunction.GetLanguageText(6, 8, "หมายเหตุ")
        xcmdAddFlexibleProduct.Text = POSLanguageFunction.GetLanguageText(6, 9, "ตกลง")
        xcmdCancel.Text = POSLanguageFunction.GetLanguageText(6, 10, "ยกเลิก")
        xcmdDeleteProduct.Text = POSLanguageFunction.GetLanguageText(6, 11, "ลบสินค้า")
        xcmdComment.Text = POSLanguageFunction.GetLanguageText(6, 19, "Comment")
        lblAddAmount.Text = POSLanguageFunction.GetLanguageText(6, 18, "จำนวนที่เพิ่ม")

        ' Keypad digits are fixed text and do not go through the language lookup.
        cmdKeyPadClear.Text = "C"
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

        Me.Text = POSLanguageFunction.GetLanguageText(6, 12, "เลือกสินค้าจากชุดสินค้าที่กำหนด")
    End Sub

    Private Sub txtAddAmount_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtAddAmount.KeyPress

        ' Enter, digits and Backspace fall through empty cases and are accepted; any other key,
        ' including a decimal point or minus sign, is marked handled and dropped, so typed amounts
        ' are whole and non-negative. Text pasted into the box does not raise KeyPress.
        Select Case e.KeyChar
            Case ChrW(Keys.Enter)
            Case "0"c To "9"c
            Case ChrW(Keys.Back)
            Case Else
                'Not allow
                e.Handled = True
        End Select

    End Sub

    ''' <summary>
    ''' Returns True with no database call when the feature flag is off, or when the product already
    ''' appears among the picked items or among qualifying orders. Otherwise it builds a
    ''' comma-separated list of the other product IDs, asks the database for products that may not
    ''' be ordered with this one, and on any hit shows the first clash by name and returns False.
    ''' </summary>
    Private Function CheckProductInFlexibleCanOrderTogether(ByVal addIndex As Integer) As Boolean

        If clsUtilData.POSCheckProductCanOrderTogetherFeature = False Then
            Return True
        End If

        Dim dtProductCanNotOrderTogether As DataTable
        Dim i As Integer
        Dim szProductIDList As String = ""
        Dim szWarningMessage As String
        ' A match returns before its ID is appended, so the list only matters when the product is
        ' new to both collections.
        For i = 0 To orderForFlexibleProductList.Count - 1
            If orderForFlexibleProductList.Item(i).ProductID = dtProductInFlexibleSet.Rows(addIndex).Item("ProductID") Then
                'Same Product in list can order together
                Return True
            End If
            szProductIDList &= orderForFlexibleProductList.Item(i).ProductID & ", "
        Next
        For i = 0 To _transDetail.OrderList.Count - 1
            ' Only order statuses 1, 2 and 5 are considered; lines with any other status are
            ' skipped entirely.
            Select Case _transDetail.OrderList.Item(i).iOrderStatus
                Case 1, 2, 5
                Case Else
                    Continue For
            End Select
            ' Lines whose iOrderLinkID equals _updateOrderDetailID are ignored both here and when
            ' building the list below.
            If _transDetail.OrderList.Item(i).iProductID = dtProductInFlexibleSet.Rows(addIndex).Item("ProductID") And _
            _transDetail.OrderList.Item(i).iOrderLinkID <> _updateOrderDetailID _
            Then
                'Same Product in list can order together
                Return True
            End If
            ' Lines with product ID 0 are left out of the list.
            If _transDetail.OrderList.Item(i).iProductID <> 0 And _
            _transDetail.OrderList.Item(i).iOrderLinkID <> _updateOrderDetailID _
            Then
                szProductIDList &= _transDetail.OrderList.Item(i).iProductID & ", "
            End If
        Next

        ' An empty list means there is nothing to compare against, so no clash is possible.
        If szProductIDList = "" Then
            Return True
        Else
            ' Drops the trailing ", ": "12, 34, " has length 8, and Mid(…, 1, 6) gives "12, 34".
            szProductIDList = Mid(szProductIDList, 1, Len(szProductIDList) - 2)
            dtProductCanNotOrderTogether = POSDBSQLFront.POSManageTransaction.NotOrderTogether_GetProductCanNotOrderTogetherWithGroupOfProduct(clsVariable.POSDBUtil, clsVariable.POSConn, dtProductInFlexibleSet.Rows(addIndex).Item("ProductID"), szProductIDList)
            If dtProductCanNotOrderTogether.Rows.Count <> 0 Then
                ' Only the first returned row is named in the warning, even if several products
                ' clash.
                szWarningMessage = POSLanguageFunction.GetLanguageText(5, 55, "ไม่อนุญาตให้สั่ง") & " " & dtProductInFlexibleSet.Rows(addIndex).Item("ProductName") & " " & POSLanguageFunction.GetLanguageText(5, 56, "ร่วมกับ") & " " & dtProductCanNotOrderTogether.Rows(0).Item("ProductName")
                POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(szWarningMessage, POSLanguageFunction.GetLanguageText(6, 21, "ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
                Return False
            Else
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' Any non-numeric text, including an empty box, gives an order amount of 1, while a typed "0"
    ''' is numeric and gives 0. With ProductAmount 2 and a typed 3, the normal path gives order
    ''' amount 3, per unit 2, group amount 6. When ShowOnOrder is 2 it gives order amount 6, per
    ''' unit 1, group amount 6. Both paths count the same against the group and differ only in how
    ''' the amount is split.
    ''' </summary>
    Private Function CheckAndGetValidAddProductAmount(ByVal groupData As GroupOfFlexible_Data, ByVal addIndex As Integer, ByRef addOrderAmount As Decimal, ByRef addAmountInFlexible As Decimal, ByRef amountInFlexiblePerUnit As Decimal) As Boolean

        If IsNumeric(txtAddAmount.Text) = False Then
            addOrderAmount = 1
        Else
            addOrderAmount = CDec(txtAddAmount.Text)
        End If

        amountInFlexiblePerUnit = dtProductInFlexibleSet.Rows(addIndex).Item("ProductAmount")

        ' The ShowOnOrder column is optional; without it every row takes the normal path.
        If dtProductInFlexibleSet.Columns.Contains("ShowOnOrder") = True Then
            If dtProductInFlexibleSet.Rows(addIndex).Item("ShowOnOrder") = 2 Then
                addOrderAmount *= dtProductInFlexibleSet.Rows(addIndex).Item("ProductAmount")
                amountInFlexiblePerUnit = 1
            End If
        End If

        addAmountInFlexible = addOrderAmount * amountInFlexiblePerUnit

        'Check product amount
        If groupData.RequireAmount > 0 Then
            'Check amount to add > available amount
            Dim currentTotalAddAmount As Decimal
            currentTotalAddAmount = groupData.CurrentAddAmount + addAmountInFlexible
            If currentTotalAddAmount > groupData.RequireAmount Then
                'Amount to add > Available
                POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(6, 20, "ไม่สามารถเพิ่มสินค้าได้ เนื่องจากจำนวนสินค้าที่จะเพิ่มมีมากกว่าจำนวนที่สามารถเพิ่มได้"), POSLanguageFunction.GetLanguageText(6, 21, "ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
                ' On refusal addOrderAmount is set to -1, while the other two ByRef outputs keep
                ' the values computed above.
                addOrderAmount = -1
                Return False
            End If
        End If

        Return True


    End Function

    ''' <summary>
    ''' Each digit button hands its digit to InsertKeyPadTextIntoTextBox for txtAddAmount, so keypad
    ''' input does not come from the KeyPress filter.
    ''' </summary>
    Private Sub cmdKeyPadOne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadOne.Click
        InsertKeyPadTextIntoTextBox(txtAddAmount, "1")
    End Sub

    Private Sub cmdKeyPadTwo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadTwo.Click
        InsertKeyPadTextIntoTextBox(txtAddAmount, "2")
    End Sub

    Private Sub cmdKeyPadThree_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadThree.Click
        InsertKeyPadTextIntoTextBox(txtAddAmount, "3")
    End Sub

    Private Sub cmdKeyPadFour_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadFour.Click
        InsertKeyPadTextIntoTextBox(txtAddAmount, "4")
    End Sub

    Private Sub cmdKeyPadFive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadFive.Click
        InsertKeyPadTextIntoTextBox(txtAddAmount, "5")
    End Sub

    Private Sub cmdKeyPadSix_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadSix.Click
        InsertKeyPadTextIntoTextBox(txtAddAmount, "6")
    End Sub

    Private Sub cmdKeyPadSeven_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadSeven.Click
        InsertKeyPadTextIntoTextBox(txtAddAmount, "7")
    End Sub

    Private Sub cmdKeyPadEight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadEight.Click
        InsertKeyPadTextIntoTextBox(txtAddAmount, "8")
    End Sub

    Private Sub cmdKeyPadNine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadNine.Click
        InsertKeyPadTextIntoTextBox(txtAddAmount, "9")
    End Sub

    Private Sub cmdKeyPadZero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadZero.Click
        InsertKeyPadTextIntoTextBox(txtAddAmount, "0")
    End Sub

    Private Sub cmdKeyPadClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadClear.Click
        ' An emptied box is read as an amount of 1 by the amount check.
        txtAddAmount.Text = ""
    End Sub

    Private Sub xcmdComment_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdComment.Click

        ' Does nothing when no row is selected; only the first selected row is used.
        If lvwAddProduct.SelectedItems.Count = 0 Then Exit Sub

        Dim frmCommentDlg As FormCommentDlg
        Dim commentCommentList As List(Of OrderCommentDetail_Data)
        Dim commmentForOrderList As New List(Of Data_CommentForOrder)
        Dim txtComment As String
        Dim foundIndex As Integer
        Dim FlexOrderData As FlexibleOrder_Data
        Dim tempOrderDetail As Data_OrderDetail

        ' Sub item 5 must hold a valid index into orderForFlexibleProductList, or the lookup below
        ' fails.
        foundIndex = CInt(lvwAddProduct.SelectedItems(0).SubItems(5).Text)
        FlexOrderData = orderForFlexibleProductList(foundIndex)

        commmentForOrderList = AddEditDeleteModule.ConvertOrderCommentDetailListToCommentForOrderList(clsVariable, FlexOrderData.CommentList)
        ' Builds a temporary order detail from the flexible item only to feed the comment dialog:
        ' the product name fills all five name slots, the total is price times amount, and the
        ' remaining fields are zero or empty.
        tempOrderDetail = Data_OrderDetail.NewOrderDetailData(FlexOrderData.OrderDetailID, 0, FlexOrderData.ProductID, FlexOrderData.ProductCode, FlexOrderData.ProductName, FlexOrderData.ProductName, FlexOrderData.ProductName, FlexOrderData.ProductName, FlexOrderData.ProductName, FlexOrderData.Amount, (FlexOrderData.ProductPrice * FlexOrderData.Amount), FlexOrderData.ProductPrice, FlexOrderData.ProductPrice, FlexOrderData.CommentText, FlexOrderData.OrderStatus, FlexOrderData.VATType, 0, FlexOrderData.ProductSet, False, FlexOrderData.HasServiceCharge, 0, FlexOrderData.DiscountAllow, FlexOrderData.PromoID, FlexOrderData.PromoNID, 0, 0, 0, 0, _addSaleMode, 0, "", 0, "", "", 0, CType(0, RoundType), 0, clsUtilData.POSCurrentDateTime)

        'Keep old comment text to pass into the comment dialog
        txtComment = FlexOrderData.CommentText
        ' The list converted back after the dialog closes is the same object passed in here.
        frmCommentDlg = New FrontCenterObjectLib.FormCommentDlg(clsVariable.POSConn, clsVariable.POSDBUtil, clsUtilData.POSShopID, tempOrderDetail, _transDetail, commmentForOrderList, txtComment)
        ' Cancel leaves the item's comments, text and UpdateComment flag unchanged; any other
        ' result applies the dialog's output.
        If frmCommentDlg.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
        txtComment = frmCommentDlg.szOutManualComment
        commentCommentList = AddEditDeleteModule.ConvertCommentForOrderListToOrderCommentDetailList(clsVariable, _transDetail, _addSaleMode, commmentForOrderList)
        InsertFlexibleCommentDataIntoListViewAndDataTable(foundIndex, txtComment, commentCommentList)
        FlexOrderData.UpdateComment = True

    End Sub

    Private Sub xcmdKeyboardPad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdKeyboardPad.Click
        Dim frmKeyboard As FormTouchKeyboard
        ' The comment label's caption and the current comment text are passed to the touch
        ' keyboard; Cancel keeps the existing text.
        frmKeyboard = New FormTouchKeyboard(lblFlexProductComment.Text, txtFlexProductComment.Text)
        If frmKeyboard.ShowDialog = Windows.Forms.DialogResult.Cancel Then Exit Sub
        txtFlexProductComment.Text = frmKeyboard.szOutText
    End Sub

End Class
