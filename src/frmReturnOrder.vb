' Lets a staff member return quantities of products already ordered on one transaction, and saves
' all changes together. On Load, InitialReturnProductData reads the returnable products into
' arrayProductDetail, shown ten at a time on paged buttons. It also reads earlier returns into
' arrayReturnOrder, the pending-operation list, and into the XPTable with its parallel list
' arrayCurrentReturnOrderInTableList. Choosing a button, typing an amount and pressing update
' merges the amount into arrayReturnOrder, and deleting rows reverses that. Submit then replays
' every pending operation inside one serializable MySQL transaction, sets RefreshData, can reprint
' a job order and closes the form.
Imports POSTypeClass
Imports POSBitSlot
Imports FrontCenterObjectLib
Imports FrontUtil
Imports clsAdjustFormAndControl
Imports POSOrderMySQL
Imports pRoMiSeUtil.pRoMiSeUtil
Imports POSManageTransactionMySQL
Imports POSAuthorizeAndMessageModule
Imports POSDBSQLFront
Imports POSCreateCouponVoucherNo
Imports MySql.Data.MySqlClient
Imports POSPrintJobOrder

Friend Class frmReturnOrder

#Region "Members"
    ''' <summary>
    ''' Becomes True only after the save transaction commits, so a caller reading RefreshData after
    ''' the form closes knows whether the order data changed.
    ''' </summary>
    Private _refreshData As Boolean
    ''' <summary>
    ''' Transaction being returned against; its TransactionID and ComputerID identify the
    ''' transaction in every database read and write, and it also supplies table, customer and
    ''' ticket details for printing.
    ''' </summary>
    Private _transDetail As POSTypeClass.Data_TransactionDetail
    ''' <summary>
    ''' Staff member recorded on every return written to the database and on the reprinted job
    ''' order.
    ''' </summary>
    Private _returnStaff As POSTypeClass.Data_StaffDetail
#End Region

#Region "Properties"
    Public ReadOnly Property RefreshData() As Boolean
        Get
            RefreshData = _refreshData
        End Get
    End Property
#End Region

#Region "Construstor"
    ''' <summary>
    ''' Only sizes and labels the form here; no order data is read until the Load event calls
    ''' InitialReturnProductData.
    ''' </summary>
    Public Sub New(ByVal clsGlobalVariable As ClassGlobalVariable, ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal returnStaff As POSTypeClass.Data_StaffDetail)
        Me.InitializeComponent()

        ' Stored first because every database call in the form goes through clsVariable's
        ' POSDBUtil and POSConn.
        clsVariable = clsGlobalVariable
        Call SetControlPropertyInForm()

        Dim frmSize As New Size(FORM_WIDTH, FORM_HEIGHT)
        Me.Size = AdjustForm.AdjustSizeByScreenResolution(frmSize)

        ' Each container is adjusted separately, so controls inside the group boxes and panels are
        ' scaled as well as the form's direct children.
        AdjustForm.AdjustControlByScreenResolution(Me)
        AdjustForm.AdjustControlByScreenResolution(Me.grbOrderDetail)
        AdjustForm.AdjustControlByScreenResolution(Me.grbReturnOrder)
        AdjustForm.AdjustControlByScreenResolution(Me.pnlOrderDetail)
        AdjustForm.AdjustControlByScreenResolution(Me.pnlNumberKeyPad)

        _refreshData = False
        Me._transDetail = transDetail
        Me._returnStaff = returnStaff

    End Sub
#End Region

#Region "Constant and Member Variables for Return Product"
    Private clsVariable As ClassGlobalVariable
    ''' <summary>
    ''' Base design size of the form before AdjustSizeByScreenResolution scales it.
    ''' </summary>
    Private Const FORM_WIDTH As Integer = 1008
    Private Const FORM_HEIGHT As Integer = 687
    ''' <summary>
    ''' Number of product buttons in pnlOrderDetail (cmdReturnOrder1 to cmdReturnOrder10), which is
    ''' also the page size used by LoadReturnOrderButton.
    ''' </summary>
    Private Const NUMBERBUTTON_OF_RETURNORDER As Integer = 10
    ''' <summary>
    ''' Column indexes in xptDisplayReturnOrder rows; column 0 is an empty cell, so they must stay
    ''' in line with the cell order built in InsertReturnProductIntoTableListviewAndReturnList.
    ''' </summary>
    Private Const POSITION_PRODUCTNAME As Integer = 1
    Private Const POSITION_RETURNAMOUNT As Integer = 2
    Private Const POSITION_LEFTAMOUNT As Integer = 3
    ''' <summary>
    ''' Column whose cell button click is routed to DeleteReturnOrder.
    ''' </summary>
    Private Const POSITION_DELETEBUTTON As Integer = 4
    ''' <summary>
    ''' Appended to the name of a product line tied to a comment order, so the same product with and
    ''' without a comment gets distinct names and name-based matching can tell them apart.
    ''' </summary>
    Private Const TEXT_AFTERORDERHASCOMMENT As String = "**"

    ''' <summary>
    ''' Products that can be returned. OrderAmount holds the amount still available and goes down as
    ''' returns are added, and each button Tag is an index into this list.
    ''' </summary>
    Dim arrayProductDetail As List(Of ProductDetailForReturn_Data)
    ''' <summary>
    ''' Pending return operations, one per product line. Each is marked AddNew, EditAmount,
    ''' DeleteOrder or InitialData, and the save handler replays them in that order.
    ''' </summary>
    Dim arrayReturnOrder As List(Of AddEditReturnOrderDetail_Data)
    ''' <summary>
    ''' Kept index-for-index in step with the rows of xptDisplayReturnOrder: row i describes item i.
    ''' Any code that adds or removes a row must change this list the same way.
    ''' </summary>
    Dim arrayCurrentReturnOrderInTableList As List(Of AddEditReturnOrderDetail_Data)

    ''' <summary>
    ''' Index into arrayProductDetail of the selected product button, or -1 when nothing is
    ''' selected.
    ''' </summary>
    Dim returnProductIndex As Integer

#End Region

#Region "Form Processing"
    Private Sub SetControlPropertyInForm()

        Call SetTextInControl()
        Call SetFontAndColorOfButton()

    End Sub

    ''' <summary>
    ''' Every label is given a text from group 56 of the language table, with a fixed text as the
    ''' third argument.
    ''' </summary>
    Private Sub SetTextInControl()

        lblOrderAmount.Text = POSLanguageFunction.GetLanguageText(56, 1, "จำนวน")
        lblReturnAmount.Text = POSLanguageFunction.GetLanguageText(56, 2, "จำนวนคืน")

        xcmdUpdateReturnProduct.Text = POSLanguageFunction.GetLanguageText(56, 3, "คืนสินค้า")
        xcmdRemoveAllReturnProduct.Text = POSLanguageFunction.GetLanguageText(56, 4, "Clear All")

        txtColReturnOrder.Text = POSLanguageFunction.GetLanguageText(56, 5, "รายการ")
        txtColReturnAmount.Text = POSLanguageFunction.GetLanguageText(56, 6, "จน. ที่คืน")
        txtColLeftAmount.Text = POSLanguageFunction.GetLanguageText(56, 7, "จน. คงเหลือ")
        cmdColDelete.Text = POSLanguageFunction.GetLanguageText(56, 8, "ลบ")

        xcmdSubmitReturnProduct.Text = POSLanguageFunction.GetLanguageText(56, 9, "บันทึก")
        cmdCancel.Text = POSLanguageFunction.GetLanguageText(56, 10, "ยกเลิก")

        chkPrintReturnOrder.Text = POSLanguageFunction.GetLanguageText(56, 11, "พิมพ์รายการที่คืน")

        lblHeader.Text = POSLanguageFunction.GetLanguageText(56, 12, "คืนสินค้า")
        Me.Text = POSLanguageFunction.GetLanguageText(56, 13, "คืนสินค้า")

        cmdReturnProductIncreaseAmount.Text = "+"
        cmdReturnProductDecreaseAmount.Text = "-"
        cmdKeyPadBack.Text = "<<"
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

    End Sub

    ''' <summary>
    ''' Walks the ten product buttons in tab order starting from cmdReturnOrder1 and leaves them all
    ''' disabled until data is loaded. This relies on the ten buttons being consecutive in
    ''' pnlOrderDetail's tab order, which every button loop in this form also needs.
    ''' </summary>
    Private Sub SetFontAndColorOfButton()
        Dim iCnt As Integer
        Dim currentButton As MyXPButton.MyXPButton = cmdReturnOrder1

        For iCnt = 0 To 9

            currentButton.ButtonColorB = clsBtnColor.clItem
            currentButton.Enabled = False

            ' Return Button property for next loop
            currentButton = CType(Me.pnlOrderDetail.GetNextControl(currentButton, True), MyXPButton.MyXPButton)

        Next iCnt

    End Sub


#End Region

#Region "Load Return Product Button Detail"
    ''' <summary>
    ''' Shows one page of up to ten products starting at startIndex, and stores in the Previous and
    ''' Next buttons' Tags the start index each one should load. Example with 23 products:
    ''' startIndex 0 fills buttons for items 0 to 9, sees item 10 when the counter reaches 11,
    ''' enables Next with Tag 10 and leaves Previous disabled. startIndex 20 gives Previous Tag 10,
    ''' fills items 20 to 22, then blanks the other seven buttons.
    ''' </summary>
    Private Sub LoadReturnOrderButton(ByVal startIndex As Integer)
        Dim showNextButton As Boolean = False

        If startIndex > 0 Then
            Me.cmdPreviousReturnOrder.Enabled = True
            Me.cmdPreviousReturnOrder.Tag = startIndex - NUMBERBUTTON_OF_RETURNORDER
        Else
            Me.cmdPreviousReturnOrder.Enabled = False
        End If

        Dim addButtonCount As Integer = 1
        Dim returnOrderIndex As Integer
        Dim productDetail As ProductDetailForReturn_Data
        Dim currentButton As MyXPButton.MyXPButton = Me.cmdReturnOrder1

        currentButton.ButtonColorB = clsBtnColor.clItem
        For returnOrderIndex = startIndex To arrayProductDetail.Count - 1
            ' Reaching an eleventh item means more items remain past this page, so the loop stops
            ' and Next is enabled from this index.
            If addButtonCount > NUMBERBUTTON_OF_RETURNORDER Then

                If returnOrderIndex < arrayProductDetail.Count Then
                    showNextButton = True
                    Exit For
                Else
                    showNextButton = False
                    Exit For
                End If

            End If
            productDetail = arrayProductDetail(returnOrderIndex)

            currentButton.Enabled = True
            currentButton.Text = productDetail.ProductName & " (" & Format(productDetail.OrderAmount, FrontUtil.clsUtilData.StringFormat_Amount) & ")"
            currentButton.Tag = returnOrderIndex
            currentButton.ButtonColorB = clsBtnColor.clItem
            ' Moves to the next product button in tab order for the next item.
            currentButton = CType(Me.pnlOrderDetail.GetNextControl(currentButton, True), MyXPButton.MyXPButton)
            addButtonCount = addButtonCount + 1
        Next returnOrderIndex

        If showNextButton Then
            Me.cmdNextReturnOrder.Enabled = True
            ' After the early exit, returnOrderIndex is the first item not shown, which becomes
            ' the start of the next page.
            Me.cmdNextReturnOrder.Tag = returnOrderIndex
        Else
            Me.cmdNextReturnOrder.Enabled = False

            ' Blanks the buttons left unused on the last page. If exactly ten items were shown,
            ' addButtonCount is 11 and this loop runs zero times.
            For returnOrderIndex = addButtonCount To NUMBERBUTTON_OF_RETURNORDER
                currentButton.Text = ""
                currentButton.ButtonColorB = clsBtnColor.clItem
                currentButton.Enabled = False
                ' A Tag of -1 keeps blank buttons from ever matching a product index in
                ' UpdateProductAmountInReturnButton.
                currentButton.Tag = -1
                currentButton = CType(Me.pnlOrderDetail.GetNextControl(currentButton, True), MyXPButton.MyXPButton)
            Next returnOrderIndex
        End If

    End Sub

    ''' <summary>
    ''' Adds one row to the table and the matching entry to arrayCurrentReturnOrderInTableList at
    ''' the same time, which keeps the two aligned. orderID is the saved order detail ID, or -1 for
    ''' a return not yet saved.
    ''' </summary>
    Private Sub InsertReturnProductIntoTableListviewAndReturnList(ByVal productName As String, ByVal returnAmount As Decimal, ByVal leftAmount As Decimal, _
                                                                  ByVal productID As Integer, ByVal orderID As Integer, ByVal returnFromOrderID As Integer)
        ' Display in Listview
        Dim insertRow As New XPTable.Models.Row

        ' Cell order here defines the POSITION_ constants: blank, name, return amount, left
        ' amount, delete button.
        insertRow.Cells.Add(New XPTable.Models.Cell(""))
        insertRow.Cells.Add(New XPTable.Models.Cell(productName))
        insertRow.Cells.Add(New XPTable.Models.Cell(Format(returnAmount, FrontUtil.clsUtilData.StringFormat_Amount)))
        insertRow.Cells.Add(New XPTable.Models.Cell(Format(leftAmount, FrontUtil.clsUtilData.StringFormat_Amount)))
        insertRow.Cells.Add(New XPTable.Models.Cell(POSLanguageFunction.GetLanguageText(56, 8, "ลบ")))

        xptDisplayReturnOrder.TableModel.Rows.Add(insertRow)
        arrayCurrentReturnOrderInTableList.Add(AddEditReturnOrderDetail_Data.NewAddEditReturnOrderDetail(orderID, returnFromOrderID, productID, productName, returnAmount, leftAmount))
    End Sub

    ''' <summary>
    ''' Updates the table row for one return line, or appends a row when none matches. A row is a
    ''' candidate only when its OrderDetailID equals orderDetailID. Saved lines (ID not -1) match on
    ''' that ID alone. Unsaved lines (-1) match on product ID plus returnFromOrderID, or on product
    ''' name when the product ID is 0.
    ''' </summary>
    Private Sub UpdateReturnAndLeftAmountInListView(ByVal productName As String, ByVal productID As Integer, ByVal orderDetailID As Integer, ByVal returnFromOrderID As Integer, ByVal returnAmount As Decimal, ByVal leftAmount As Decimal)
        Dim indexInListView As Integer = -1
        Dim i As Integer
        Dim updateProductInListView As AddEditReturnOrderDetail_Data

        For i = 0 To xptDisplayReturnOrder.TableModel.Rows.Count - 1
            updateProductInListView = arrayCurrentReturnOrderInTableList.Item(i)

            If updateProductInListView.OrderDetailID = orderDetailID Then
                If orderDetailID <> -1 Then
                    indexInListView = i
                    Exit For
                End If

                If updateProductInListView.ReturnProductID = productID And updateProductInListView.ReturnFromOrderDetailID = returnFromOrderID Then
                    If productID <> 0 Then
                        indexInListView = i
                        Exit For
                    ElseIf updateProductInListView.ReturnProductName = productName Then
                        indexInListView = i
                        Exit For
                    End If
                End If
            End If


        Next i

        ' After Exit For, i equals indexInListView, so the row found above is the one updated.
        If indexInListView >= 0 Then
            xptDisplayReturnOrder.TableModel.Rows(i).Cells(POSITION_RETURNAMOUNT).Text = Format(returnAmount, FrontUtil.clsUtilData.StringFormat_Amount)
            xptDisplayReturnOrder.TableModel.Rows(i).Cells(POSITION_LEFTAMOUNT).Text = Format(leftAmount, FrontUtil.clsUtilData.StringFormat_Amount)
        Else
            ' No existing row was found, for example for a first-time return or for a line whose
            ' row was deleted earlier, so a new row is added.
            InsertReturnProductIntoTableListviewAndReturnList(productName, returnAmount, leftAmount, productID, orderDetailID, returnFromOrderID)
        End If

    End Sub

    ''' <summary>
    ''' Refreshes the label of the button whose Tag equals productIndex. Only the current page's
    ''' buttons are searched, so a product on another page gets no button change here. Its new
    ''' OrderAmount in arrayProductDetail is picked up when that page is loaded again.
    ''' </summary>
    Private Sub UpdateProductAmountInReturnButton(ByVal productIndex As Integer, ByVal updateProductName As String, ByVal updateProductAmount As Decimal)
        Dim iCnt As Integer
        Dim currentButton As MyXPButton.MyXPButton = cmdReturnOrder1

        For iCnt = 0 To NUMBERBUTTON_OF_RETURNORDER - 1

            If currentButton.Tag = productIndex Then
                currentButton.Text = updateProductName & " (" & Format(updateProductAmount, FrontUtil.clsUtilData.StringFormat_Amount) & ")"
                Exit For
            End If

            currentButton = CType(Me.pnlOrderDetail.GetNextControl(currentButton, True), MyXPButton.MyXPButton)
        Next iCnt

    End Sub

    Private Sub cmdMoveToOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNextReturnOrder.Click, cmdPreviousReturnOrder.Click
        ' The Tag was set by LoadReturnOrderButton to the start index of the page to show.
        LoadReturnOrderButton(sender.Tag)
    End Sub
#End Region

#Region "Return Product method"

    ''' <summary>
    ''' Selects a product. All highlights are reset, the clicked button is highlighted, and its
    ''' still-available amount is shown with the return amount starting at 0. The update, plus/minus
    ''' and keypad controls are enabled only for this selection.
    ''' </summary>
    Private Sub cmdReturnOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReturnOrder10.Click, cmdReturnOrder9.Click, cmdReturnOrder8.Click, cmdReturnOrder7.Click, cmdReturnOrder6.Click, cmdReturnOrder5.Click, cmdReturnOrder4.Click, cmdReturnOrder3.Click, cmdReturnOrder2.Click, cmdReturnOrder1.Click
        Dim productDetail As ProductDetailForReturn_Data

        ClearAllReturnButtonAndTextBox()
        sender.ButtonColorB = clsBtnColor.clActive

        ' The button Tag is the product's index in arrayProductDetail; blank buttons are disabled,
        ' so a -1 Tag never gets here.
        returnProductIndex = sender.Tag
        productDetail = arrayProductDetail(returnProductIndex)

        Me.txtProductName.Text = productDetail.ProductName
        ' Shows the amount still available, which CheckValidReturnProduct later uses as the upper
        ' limit.
        Me.txtOrderAmount.Text = Format(productDetail.OrderAmount, FrontUtil.clsUtilData.StringFormat_Amount)
        Me.txtReturnAmount.Text = 0
        Me.txtReturnAmount.Select()
        Me.xcmdUpdateReturnProduct.Enabled = True
        Me.cmdReturnProductIncreaseAmount.Enabled = True
        Me.cmdReturnProductDecreaseAmount.Enabled = True
        pnlNumberKeyPad.Enabled = True
    End Sub

    ''' <summary>
    ''' Clears the selection and disables amount entry. Setting returnProductIndex to -1 makes
    ''' CheckValidReturnProduct refuse an update until a product is chosen again.
    ''' </summary>
    Private Sub ClearAllReturnButtonAndTextBox()
        Dim currrentButton As MyXPButton.MyXPButton = cmdReturnOrder1
        Dim iCnt As Integer

        For iCnt = 0 To NUMBERBUTTON_OF_RETURNORDER - 1
            currrentButton.ButtonColorB = clsBtnColor.clItem
            currrentButton = CType(Me.pnlOrderDetail.GetNextControl(currrentButton, True), MyXPButton.MyXPButton)
        Next iCnt

        txtProductName.Text = ""
        txtReturnAmount.Text = ""
        txtOrderAmount.Text = ""
        xcmdUpdateReturnProduct.Enabled = False
        Me.cmdReturnProductIncreaseAmount.Enabled = False
        Me.cmdReturnProductDecreaseAmount.Enabled = False
        pnlNumberKeyPad.Enabled = False
        returnProductIndex = -1
    End Sub


    ''' <summary>
    ''' Rebuilds all three lists from the database. Returnable products go into arrayProductDetail,
    ''' and earlier returns for this transaction go into both the table (with its parallel list) and
    ''' arrayReturnOrder.
    ''' </summary>
    Private Sub InitialReturnProductData()
        Dim iCnt As Integer
        Dim strProductName As String

        arrayProductDetail = New List(Of ProductDetailForReturn_Data)
        arrayReturnOrder = New List(Of AddEditReturnOrderDetail_Data)
        arrayCurrentReturnOrderInTableList = New List(Of AddEditReturnOrderDetail_Data)

        Dim tblOrderForReturn As DataTable
        Dim tblOldReturnOrderDetail As New DataTable

        ' Besides returning the orderable products, this call is followed by reading the earlier
        ' return lines from tblOldReturnOrderDetail.
        tblOrderForReturn = POSDBSQLFront.POSManageTransaction.GetOrderForReturn(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TransactionID, _transDetail.ComputerID, FrontUtil.clsUtilData.POSComputerID, True, FrontUtil.clsUtilData.GetCurrentLangIDForProductName, tblOldReturnOrderDetail)

        For iCnt = 0 To tblOrderForReturn.Rows.Count - 1

            ' A nonzero OrderIDHasComment links the product line to a comment order; that ID is
            ' later compared with ReturnFromOrderDetailID to pair products with return lines.
            If tblOrderForReturn.Rows(iCnt).Item("OrderIDHasComment") = 0 Then
                strProductName = CStr(tblOrderForReturn.Rows(iCnt).Item("ProductName"))
            Else
                strProductName = CStr(tblOrderForReturn.Rows(iCnt).Item("ProductName") & TEXT_AFTERORDERHASCOMMENT)
            End If
            arrayProductDetail.Add(ProductDetailForReturn_Data.NewProductDetailForReturn(CInt(tblOrderForReturn.Rows(iCnt).Item("ProductID")), strProductName, CDec(tblOrderForReturn.Rows(iCnt).Item("TotalAmount")), CInt(tblOrderForReturn.Rows(iCnt).Item("ProductSetType")), CInt(tblOrderForReturn.Rows(iCnt).Item("OrderIDHasComment"))))

        Next iCnt

        ' Shows the first page of product buttons.
        LoadReturnOrderButton(0)

        For iCnt = 0 To tblOldReturnOrderDetail.Rows.Count - 1

            ' Earlier returns linked to a comment order get the same "**" suffix as their product
            ' line, so name matching against arrayProductDetail still works.
            If tblOldReturnOrderDetail.Rows(iCnt).Item("ReturnFromOrderDetailID") = 0 Then
                strProductName = CStr(tblOldReturnOrderDetail.Rows(iCnt).Item("ProductName"))
            Else
                strProductName = CStr(tblOldReturnOrderDetail.Rows(iCnt).Item("ProductName") & TEXT_AFTERORDERHASCOMMENT)
            End If

            ' Saved return amounts are negated so the form works with positive amounts; the save
            ' handler negates them again when writing. CurrentAmount becomes the line's left
            ' amount.
            InsertReturnProductIntoTableListviewAndReturnList(strProductName, CDec(-tblOldReturnOrderDetail.Rows(iCnt).Item("ReturnAmount")), CDec(tblOldReturnOrderDetail.Rows(iCnt).Item("CurrentAmount")), _
                                                              CInt(tblOldReturnOrderDetail.Rows(iCnt).Item("ProductID")), CInt(tblOldReturnOrderDetail.Rows(iCnt).Item("OrderDetailID")), CInt(tblOldReturnOrderDetail.Rows(iCnt).Item("ReturnFromOrderDetailID")))
            ' Unlike new lines, no ReturnOperation is set on these entries; the save handler
            ' writes nothing for entries marked InitialData.
            arrayReturnOrder.Add(AddEditReturnOrderDetail_Data.NewAddEditReturnOrderDetail(CInt(tblOldReturnOrderDetail.Rows(iCnt).Item("OrderDetailID")), CInt(tblOldReturnOrderDetail.Rows(iCnt).Item("ReturnFromOrderDetailID")), CInt(tblOldReturnOrderDetail.Rows(iCnt).Item("ProductID")), strProductName, CDec(-tblOldReturnOrderDetail.Rows(iCnt).Item("ReturnAmount")), CDec(tblOldReturnOrderDetail.Rows(iCnt).Item("CurrentAmount"))))
        Next iCnt

        ' Leaves the form with no product selected and amount entry disabled.
        ClearAllReturnButtonAndTextBox()

    End Sub

#End Region

#Region "Delete Return Product method"


    Private Sub xptDisplayReturnOrder_CellButtonClicked(ByVal sender As Object, ByVal e As XPTable.Events.CellButtonEventArgs) Handles xptDisplayReturnOrder.CellButtonClicked
        ' Only the delete column's button acts; other cell buttons are ignored.
        Select Case e.Column
            Case POSITION_DELETEBUTTON
                DeleteReturnOrder(e.Cell.Row.Index)
        End Select
    End Sub

    Private Sub xcmdRemoveAllReturnProduct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdRemoveAllReturnProduct.Click
        ' -1 means every row in the table is deleted.
        DeleteReturnOrder(-1)
    End Sub

    ''' <summary>
    ''' Removes one table row (indexInList) or all rows (-1). For each removed row it finds the
    ''' pending operation, gives the product's amount back, and either drops the operation or marks
    ''' it for deletion on save. Rows and parallel-list entries are removed only after the loop,
    ''' because the loop reads arrayCurrentReturnOrderInTableList by row index.
    ''' </summary>
    Private Sub DeleteReturnOrder(ByVal indexInList As Integer)
        Dim needDelete As Boolean
        Dim i, j, k As Integer
        Dim totalAmount As Decimal
        Dim deleteProductID As Integer
        Dim deleteProductName As String
        Dim deleteReturnFromOrderID As Integer
        Dim deleteOrderDetail As New AddEditReturnOrderDetail_Data
        Dim currentProduct As New ProductDetailForReturn_Data
        Dim deleteOrderDetailID As Integer

        For i = 0 To xptDisplayReturnOrder.TableModel.Rows.Count - 1

            If indexInList = -1 Then
                needDelete = True
            ElseIf i = indexInList Then
                needDelete = True
            Else
                needDelete = False
            End If

            If needDelete Then
                ' Row i's parallel-list entry gives the keys used to find the pending operation
                ' for this row.
                deleteOrderDetail = arrayCurrentReturnOrderInTableList.Item(i)
                deleteOrderDetailID = deleteOrderDetail.OrderDetailID
                deleteProductID = deleteOrderDetail.ReturnProductID
                deleteProductName = deleteOrderDetail.ReturnProductName
                deleteReturnFromOrderID = deleteOrderDetail.ReturnFromOrderDetailID

                j = -1

                For k = 0 To arrayReturnOrder.Count - 1

                    deleteOrderDetail = arrayReturnOrder.Item(k)

                    ' Matching order: saved lines by OrderDetailID, unsaved lines by product ID
                    ' plus ReturnFromOrderDetailID, and lines with product ID 0 by name plus
                    ' ReturnFromOrderDetailID.
                    If deleteOrderDetailID <> -1 Then
                        If deleteOrderDetail.OrderDetailID = deleteOrderDetailID Then
                            j = k
                            Exit For
                        End If
                    ElseIf deleteProductID <> 0 Then
                        If deleteOrderDetail.ReturnProductID = deleteProductID And deleteOrderDetail.ReturnFromOrderDetailID = deleteReturnFromOrderID Then
                            j = k
                            Exit For
                        End If
                    ElseIf deleteOrderDetail.ReturnProductName = deleteProductName And deleteOrderDetail.ReturnFromOrderDetailID = deleteReturnFromOrderID Then
                        j = k
                        Exit For
                    End If

                Next k

                If j <> -1 Then
                    ' Return plus left amount gives back the amount that was available before the
                    ' return. Example: 5 available, 2 returned gives ReturnAmount 2 and LeftAmount
                    ' 3, so 5 is restored.
                    totalAmount = deleteOrderDetail.ReturnAmount + deleteOrderDetail.LeftAmount

                    ' Finds the product line by product ID (or name when the ID is 0) plus the
                    ' comment-order link. After the loop, k is that product's index in
                    ' arrayProductDetail.
                    For k = 0 To arrayProductDetail.Count - 1
                        currentProduct = arrayProductDetail.Item(k)

                        If deleteProductID <> 0 Then
                            If currentProduct.ProductID = deleteProductID And currentProduct.OrderIDHasComment = deleteReturnFromOrderID Then
                                Exit For
                            End If
                        ElseIf currentProduct.ProductName = deleteProductName And currentProduct.OrderIDHasComment = deleteReturnFromOrderID Then
                            Exit For
                        End If
                    Next k

                    currentProduct.OrderAmount = totalAmount
                    UpdateProductAmountInReturnButton(k, currentProduct.ProductName, totalAmount)
                    ' If the restored product is the one currently selected, the selection is
                    ' cleared so the stale available amount shown in the text box is not used.
                    If k = returnProductIndex Then ClearAllReturnButtonAndTextBox()

                    With deleteOrderDetail
                        Select Case .ReturnOperation
                            Case AddEditReturnOrderDetail_Data.OperationType.AddNew
                                ' A line never saved only needs removing from the list. A saved
                                ' line is kept and marked DeleteOrder so the save handler deletes
                                ' its database row.
                                arrayReturnOrder.RemoveAt(j)
                            Case Else
                                .ReturnOperation = AddEditReturnOrderDetail_Data.OperationType.DeleteOrder
                        End Select
                    End With
                End If

                ' Deleting a single row stops after that row; deleting all goes on through every
                ' row.
                If indexInList <> -1 Then
                    Exit For
                End If

            End If

        Next i

        ' Table rows and parallel-list entries are removed together so row i still matches item i.
        If indexInList = -1 Then
            xptDisplayReturnOrder.TableModel.Rows.Clear()
            arrayCurrentReturnOrderInTableList.Clear()
        Else
            xptDisplayReturnOrder.TableModel.Rows.RemoveAt(indexInList)
            arrayCurrentReturnOrderInTableList.RemoveAt(indexInList)
        End If

    End Sub

#End Region

#Region "Update Return Product method"

    ''' <summary>
    ''' Checks the entry in order: a product must be selected, its available amount must be nonzero,
    ''' the text must be numeric, and the amount must be above 0 and no more than what is available.
    ''' Example: 3 available, 4 is rejected and 3 is accepted, leaving 0. Each failure shows a
    ''' message and selects the text for re-entry.
    ''' </summary>
    Private Function CheckValidReturnProduct() As Boolean

        If returnProductIndex = -1 Then
            POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(56, 15, "กรุณาเลือกสินค้าที่ต้องการคืนก่อน"), POSLanguageFunction.GetLanguageText(56, 41, "ผิดพลาด"), MessageBoxIcon.Exclamation)
            Me.txtReturnAmount.SelectAll()
            Return False
        End If

        Dim orderAmount As Decimal

        orderAmount = CDec(Me.txtOrderAmount.Text)
        If orderAmount = 0 Then
            POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(56, 16, "สินค้านี้มีจำนวนปัจจุบันเป็น 0 แล้วไม่สามารถคืนได้อีก กรุณาเลือกสินค้าใหม่ด้วย"), POSLanguageFunction.GetLanguageText(56, 14, "ผิดพลาด"), MessageBoxIcon.Exclamation)
            Me.txtReturnAmount.SelectAll()
            Return False
        End If

        ' Checked before the CDec below so text that is not a number gives a message instead of a
        ' conversion exception.
        If IsNumeric(txtReturnAmount.Text) = False Then
            POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(56, 17, "จำนวนที่ต้องการคืนต้องเป็นตัวเลขเท่านั้น กรุณาใส่ค่าใหม่ด้วย"), POSLanguageFunction.GetLanguageText(56, 14, "ผิดพลาด"), MessageBoxIcon.Exclamation)
            Me.txtReturnAmount.SelectAll()
            Return False
        End If

        Dim returnAmount As Decimal

        returnAmount = CDec(Me.txtReturnAmount.Text)

        If returnAmount <= 0 Then
            POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(56, 18, "จำนวนที่ต้องการคืนต้องมีค่ามากกว่า 0 กรุณาใส่ค่าใหม่ด้วย"), POSLanguageFunction.GetLanguageText(56, 14, "ผิดพลาด"), MessageBoxIcon.Exclamation)
            Me.txtReturnAmount.SelectAll()
            Return False
        End If

        If orderAmount < returnAmount Then
            POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(56, 19, "จำนวนที่ต้องการคืนต้องมีค่าน้อยกว่าหรือเท่ากับจำนวนสินค้าปัจจุบัน กรุณาใส่ค่าใหม่ด้วย"), POSLanguageFunction.GetLanguageText(56, 14, "ผิดพลาด"), MessageBoxIcon.Exclamation)
            Me.txtReturnAmount.SelectAll()
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' Adds the entered amount as a return for the selected product, merging with any existing
    ''' pending line for the same product and comment link. Then the table row, button label and
    ''' available amount are updated and the selection is cleared.
    ''' </summary>
    Private Sub xcmdUpdateReturnProduct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdUpdateReturnProduct.Click
        Dim needInsert As Boolean
        Dim i As Integer
        Dim productDetail As ProductDetailForReturn_Data

        Dim leftAmount As Decimal
        Dim returnAmount As Decimal


        If CheckValidReturnProduct() = False Then
            Exit Sub
        End If

        productDetail = arrayProductDetail(returnProductIndex)
        returnAmount = CDec(Me.txtReturnAmount.Text)
        ' New available amount, e.g. 5 available and 2 returned leaves 3.
        leftAmount = CDec(Me.txtOrderAmount.Text) - returnAmount

        needInsert = False
        Dim orderDetail As New AddEditReturnOrderDetail_Data
        ' needInsert ends True when an existing pending line for this product is found, and False
        ' when a new one must be created.
        For i = 0 To arrayReturnOrder.Count - 1
            orderDetail = arrayReturnOrder.Item(i)

            If productDetail.ProductID <> 0 Then
                If orderDetail.ReturnProductID = productDetail.ProductID And orderDetail.ReturnFromOrderDetailID = productDetail.OrderIDHasComment Then
                    needInsert = True
                    Exit For
                End If
            ElseIf orderDetail.ReturnProductName = productDetail.ProductName And orderDetail.ReturnFromOrderDetailID = productDetail.OrderIDHasComment Then
                needInsert = True
                Exit For
            End If

        Next i

        Dim operationOrderDetailID As Integer

        If needInsert = False Then
            ' A new line gets OrderDetailID -1 because it has no database row yet; the save
            ' handler creates one.
            orderDetail = AddEditReturnOrderDetail_Data.NewAddEditReturnOrderDetail(-1, productDetail.OrderIDHasComment, productDetail.ProductID, productDetail.ProductName, returnAmount, leftAmount)
            orderDetail.ReturnOperation = AddEditReturnOrderDetail_Data.OperationType.AddNew
            arrayReturnOrder.Add(orderDetail)
            operationOrderDetailID = -1
        Else
            With orderDetail
                ' Merging rules. AddNew and EditAmount add to the amount. InitialData adds to the
                ' saved amount and becomes EditAmount, e.g. saved 2 plus 1 gives 3, which is
                ' written as -3. DeleteOrder restarts at the new amount and becomes EditAmount,
                ' because deletion already gave the old amount back.
                Select Case .ReturnOperation
                    Case AddEditReturnOrderDetail_Data.OperationType.AddNew
                        .ReturnAmount += returnAmount
                    Case AddEditReturnOrderDetail_Data.OperationType.DeleteOrder
                        .ReturnAmount = returnAmount
                        .ReturnOperation = AddEditReturnOrderDetail_Data.OperationType.EditAmount
                    Case AddEditReturnOrderDetail_Data.OperationType.InitialData
                        .ReturnAmount += returnAmount
                        .ReturnOperation = AddEditReturnOrderDetail_Data.OperationType.EditAmount
                    Case AddEditReturnOrderDetail_Data.OperationType.EditAmount
                        .ReturnAmount += returnAmount
                End Select

                ' Passed to the table update so saved lines match by ID and new ones (-1) match by
                ' product; a line deleted earlier has no row and gets a new one.
                operationOrderDetailID = .OrderDetailID
                .LeftAmount = leftAmount
            End With
        End If

        ' Lowers the available amount so later validation and the button label use what remains.
        productDetail.OrderAmount = leftAmount
        UpdateReturnAndLeftAmountInListView(productDetail.ProductName, productDetail.ProductID, operationOrderDetailID, orderDetail.ReturnFromOrderDetailID, orderDetail.ReturnAmount, orderDetail.LeftAmount)
        UpdateProductAmountInReturnButton(returnProductIndex, productDetail.ProductName, leftAmount)
        ClearAllReturnButtonAndTextBox()

    End Sub

#End Region

#Region "Save Return Product method"

    ''' <summary>
    ''' Replays every pending operation against the database in one serializable transaction and
    ''' stamps them all with the same server time. On success it sets RefreshData, can reprint the
    ''' added or edited lines, and closes the form. Any exception rolls back the whole set, shows
    ''' the error and leaves the form open with RefreshData still False.
    ''' </summary>
    Private Sub xcmdSubmitReturnProduct_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdSubmitReturnProduct.Click
        Dim i As Integer
        Dim returnOrderDetail As AddEditReturnOrderDetail_Data
        Dim returnDetailID As Integer
        Dim productListForPrint As String = ""
        ' One server timestamp is taken before the loop so every write in this save carries the
        ' same time.
        Dim operationDateTime As String = FormatDateTimeForMySQL(POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))

        Dim sqlTrans As MySql.Data.MySqlClient.MySqlTransaction = clsVariable.POSConn.BeginTransaction(IsolationLevel.Serializable)

        Dim stPrintTicket As String
        Dim tableNo As String
        Dim custNo As Integer

        Try

            For i = 0 To arrayReturnOrder.Count - 1
                returnOrderDetail = arrayReturnOrder.Item(i)

                With returnOrderDetail
                    Select Case .ReturnOperation
                        Case AddEditReturnOrderDetail_Data.OperationType.InitialData
                            ' Lines loaded from the database and left unchanged need no write.
                            Continue For
                        Case AddEditReturnOrderDetail_Data.OperationType.AddNew
                            ' Return amounts are written as negative quantities. The returned ID
                            ' identifies the new detail row for the comment and link records and
                            ' for printing.
                            returnDetailID = POSOrderMySQL.AddNewReturnProduct(clsVariable.POSDBUtil, clsVariable.POSConn, sqlTrans, _transDetail.TransactionID, _transDetail.ComputerID, .ReturnProductID, .ReturnProductName, -.ReturnAmount, _returnStaff.iStaffID, FrontUtil.clsUtilData.POSComputerID, operationDateTime)
                            ' A nonzero ReturnFromOrderDetailID ties the return to a comment
                            ' order, so the comment-with-price record and the return link are
                            ' written too.
                            If .ReturnFromOrderDetailID <> 0 Then
                                POSOrderMySQL.AddNewReturnCommentWithPriceProduct(clsVariable.POSDBUtil, clsVariable.POSConn, sqlTrans, _transDetail.TransactionID, _transDetail.ComputerID, returnDetailID, .ReturnFromOrderDetailID, -.ReturnAmount, _returnStaff.iStaffID, FrontUtil.clsUtilData.POSComputerID, operationDateTime)
                                POSOrderMySQL.InsertOrderReturnProductLinkTemp(clsVariable.POSDBUtil, clsVariable.POSConn, sqlTrans, _transDetail.TransactionID, _transDetail.ComputerID, returnDetailID, .ReturnFromOrderDetailID)
                            End If
                            productListForPrint = productListForPrint & returnDetailID & ", "
                        Case AddEditReturnOrderDetail_Data.OperationType.DeleteOrder
                            ' Deletes a saved return line and, when it is tied to a comment order,
                            ' its return link.
                            POSOrderMySQL.DeleteOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, sqlTrans, .OrderDetailID, _transDetail.TransactionID, _transDetail.ComputerID)
                            If .ReturnFromOrderDetailID <> 0 Then
                                POSOrderMySQL.DeleteOrderReturnProductLinkTemp(clsVariable.POSDBUtil, clsVariable.POSConn, sqlTrans, _transDetail.TransactionID, _transDetail.ComputerID, .OrderDetailID)
                            End If
                        Case AddEditReturnOrderDetail_Data.OperationType.EditAmount
                            ' Replaces the saved amount with the merged total, negated as on
                            ' insert, and updates the linked comment detail when there is one.
                            POSOrderMySQL.UpdateOrderDetail(clsVariable.POSDBUtil, clsVariable.POSConn, sqlTrans, .OrderDetailID, _transDetail.TransactionID, _transDetail.ComputerID, CDbl(-.ReturnAmount), "")
                            If .ReturnFromOrderDetailID <> 0 Then
                                POSOrderMySQL.UpdateAmountInOrderCommentDetailForReturnProduct(clsVariable.POSDBUtil, clsVariable.POSConn, sqlTrans, .OrderDetailID, .ReturnFromOrderDetailID, _transDetail.TransactionID, _transDetail.ComputerID, -.ReturnAmount)
                            End If
                            ' Edited lines are printed as well as new ones; deleted lines are not.
                            productListForPrint = productListForPrint & .OrderDetailID & ", "
                    End Select
                End With
            Next i
            sqlTrans.Commit()

        Catch ex As Exception
            sqlTrans.Rollback()
            POSFrontAuthorizeAndMessage.MessageDialog("เกิดข้อผิดพลาดระหว่างการ Add/Edit Return Product" & ex.ToString(), "ผิดพลาด", MessageBoxIcon.Exclamation)
            Exit Sub
        End Try

        ' Set only after a successful commit, since the Catch block exits first.
        _refreshData = True

        ' Prints only when printing to the kitchen is enabled (checkbox visible), the user left it
        ' checked, and at least one line was added or edited.
        If chkPrintReturnOrder.Checked And chkPrintReturnOrder.Visible And productListForPrint <> "" Then

            Select Case FrontUtil.clsUtilData.POSCurrentInterface

                ' Restaurant tickets carry the table name and customer count; fast-food and coffee
                ' tickets carry the transaction name instead.
                Case POSTypeClass.ShopType.Restaurant
                    tableNo = POSDBSQLFront.POSManageTransaction.GetTableName(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TableID)
                    stPrintTicket = ""
                    custNo = _transDetail.NoCustomer

                Case POSTypeClass.ShopType.FastFood, POSTypeClass.ShopType.Coffee

                    stPrintTicket = _transDetail.TransacionName
                    tableNo = ""
                    custNo = 0
                Case Else
                    tableNo = ""
                    stPrintTicket = ""
                    custNo = 0
            End Select

            ' Drops the trailing ", " from the ID list, e.g. "12, 15, " becomes "12, 15".
            productListForPrint = Mid(productListForPrint, 1, Len(productListForPrint) - 2)

            clsVariable.clsPrintJobOrder.RePrintJobOrderFromFront(_transDetail.TransactionID, _transDetail.ComputerID, productListForPrint, _transDetail.TableID, tableNo, custNo, stPrintTicket, False, _returnStaff.iStaffID, _returnStaff.szStaffCode, _returnStaff.szStaffFirstName, _returnStaff.szStaffLastName, _transDetail.SaleDate, FrontUtil.clsUtilData.POSComputerID, 16, _transDetail.IsSplitTransaction, "")
        End If

        Me.Close()
    End Sub

#End Region

#Region "Cancel Return Product method"

    Private Sub xcmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()

    End Sub

#End Region

#Region "Load Return Product method"

    ''' <summary>
    ''' Loads all data when the form opens, then shows the print option only on computers whose
    ''' PrintToKitchen property is 1, checked by default; otherwise it stays hidden so no reprint
    ''' happens.
    ''' </summary>
    Private Sub frmReturnOrder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        _refreshData = False

        InitialReturnProductData()

        If FrontUtil.clsUtilData.POSComputerProperty("PrintToKitchen") = 1 Then
            chkPrintReturnOrder.Visible = True
            chkPrintReturnOrder.Checked = True
        Else
            chkPrintReturnOrder.Visible = False
        End If
    End Sub

#End Region

#Region "Number Keypad for Input Return Amount"

    ''' <summary>
    ''' Filters typed keys to digits, backspace and at most one decimal point. Enter triggers the
    ''' update button when the box is not empty. Every other key is suppressed, and
    ''' CheckValidReturnProduct still rejects any text that is not a number.
    ''' </summary>
    Private Sub txtReturnAmount_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtReturnAmount.KeyPress
        Select Case e.KeyChar

            Case ControlChars.Cr
                If Me.txtReturnAmount.Text <> "" Then Me.xcmdUpdateReturnProduct.PerformClick()

            Case "0"c To "9"c
                Exit Sub
            Case ControlChars.Back
                Exit Sub
            Case "."c
                ' Blocks a second decimal point, e.g. "1.5" cannot become "1.5.".
                If InStr(txtReturnAmount.Text, ".") > 0 Then
                    e.Handled = True
                End If
            Case Else
                e.Handled = True
        End Select


    End Sub

    Private Sub xcmdOne_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadOne.Click
        InsertKeyPadTextIntoTextBox(txtReturnAmount, "1")
    End Sub

    Private Sub xcmdTwo_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadTwo.Click
        InsertKeyPadTextIntoTextBox(txtReturnAmount, "2")
    End Sub

    Private Sub xcmdThree_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadThree.Click
        InsertKeyPadTextIntoTextBox(txtReturnAmount, "3")
    End Sub

    Private Sub xcmdFour_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadFour.Click
        InsertKeyPadTextIntoTextBox(txtReturnAmount, "4")
    End Sub

    Private Sub xcmdFive_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadFive.Click
        InsertKeyPadTextIntoTextBox(txtReturnAmount, "5")
    End Sub

    Private Sub xcmdSix_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadSix.Click
        InsertKeyPadTextIntoTextBox(txtReturnAmount, "6")
    End Sub

    Private Sub xcmdSeven_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadSeven.Click
        InsertKeyPadTextIntoTextBox(txtReturnAmount, "7")
    End Sub

    Private Sub xcmdEight_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadEight.Click
        InsertKeyPadTextIntoTextBox(txtReturnAmount, "8")
    End Sub

    Private Sub xcmdNine_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadNine.Click
        InsertKeyPadTextIntoTextBox(txtReturnAmount, "9")
    End Sub

    Private Sub xcmdZero_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadZero.Click
        InsertKeyPadTextIntoTextBox(txtReturnAmount, "0")
    End Sub

    Private Sub xcmdKeyPadClear_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadClear.Click
        txtReturnAmount.Text = ""
    End Sub

    ''' <summary>
    ''' Removes the last character and puts the caret back at the end; an empty box is left alone.
    ''' </summary>
    Private Sub xcmdKeyPadBack_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadBack.Click
        Dim iLen As Integer

        If txtReturnAmount.Text = "" Then Exit Sub

        iLen = Len(txtReturnAmount.Text)
        txtReturnAmount.Text = Mid(txtReturnAmount.Text, 1, iLen - 1)
        txtReturnAmount.SelectionStart = Len(txtReturnAmount.Text)

    End Sub

    ''' <summary>
    ''' Steps the return amount up by 1 without going over the available amount; an empty box is
    ''' left alone. Values at or below 0 jump to 1. Example: 3 available, 2 becomes 3 and 3 stays 3.
    ''' </summary>
    Private Sub cmdReturnProductIncreaseAmount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReturnProductIncreaseAmount.Click
        If Trim(Me.txtReturnAmount.Text) = "" Then
            Exit Sub
        End If

        If CDbl(Me.txtReturnAmount.Text) <= 0 Then
            Me.txtReturnAmount.Text = 1
            Exit Sub
        End If
        If CDbl(Me.txtReturnAmount.Text) < CDbl(Me.txtOrderAmount.Text) Then
            Me.txtReturnAmount.Text = Format(CDbl(Me.txtReturnAmount.Text) + 1, FrontUtil.clsUtilData.StringFormat_Amount)
        End If

    End Sub

    ''' <summary>
    ''' Steps the return amount down by 1 with a floor of 1; an empty box is left alone. Any value
    ''' at or below 1, such as 0.5, becomes 1, and 3 becomes 2.
    ''' </summary>
    Private Sub cmdReturnProductDecreaseAmount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReturnProductDecreaseAmount.Click
        If Trim(Me.txtReturnAmount.Text) = "" Then
            Exit Sub
        End If

        If CDbl(Me.txtReturnAmount.Text) <= 1 Then
            Me.txtReturnAmount.Text = 1
            Exit Sub
        End If

        Me.txtReturnAmount.Text = Format(CDbl(Me.txtReturnAmount.Text) - 1, FrontUtil.clsUtilData.StringFormat_Amount)

    End Sub

#End Region

End Class
