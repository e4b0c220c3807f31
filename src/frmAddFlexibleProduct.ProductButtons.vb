' Drives the product-picking panel of the flexible set form. A row of five group buttons picks one
' flexible group, and a page of product buttons shows the products that group offers. Clicking a
' group button stores its index in currentFlexibleSetIndex and calls MoveToFlexibleGroup. That
' method reloads dtProductInFlexibleSet, pads it with blank placeholder rows so each product sits
' in its button-order slot, and renders the first page. Paging works through the Tag of the
' Previous and Next buttons, which hold the start index of the page they lead to. Buttons are
' walked in the panel's tab order with GetNextControl, so tab order decides which button shows
' which row.
Imports POSTypeClass
Imports POSDBSQLFront
Imports pRoMiSeUtil.pRoMiSeUtil
Imports FrontCenterObjectLib
Imports FrontCenterObjectLib.FrontObjLib
Imports FrontUtil.clsUtilData
Imports FrontUtil
Imports System.IO
Friend Partial Class frmAddFlexibleProduct
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills one page of up to NUMBERBUTTON_OF_PRODUCTNAME product buttons from
    ''' dtProductInFlexibleSet, starting at row startIndex. Each filled button's Tag is its row
    ''' index, or -1 for a placeholder. If N were 20 with 25 rows, page 0 fills 20 buttons and tags
    ''' Next with 20; page 20 fills 5 buttons, blanks 15 and disables Next.
    ''' </summary>
    Private Sub LoadFlexibleProductButton(ByVal startIndex As Integer)
        Dim CanIncrease As Boolean = False


        Dim i As Integer
        Dim tmpProductBtn As MyXPButton.MyXPButton

        ' Product pictures are looked up in the Resources\MenuItem folder under the application's
        ' startup folder.
        Dim ApplicationPath As String = Application.StartupPath & Path.DirectorySeparatorChar & "Resources" & "\" & "MenuItem" & Path.DirectorySeparatorChar

        xcmdPreviousProduct.Visible = True
        xcmdNextProduct.Visible = True
        If startIndex > 0 Then
            'Prev
            xcmdPreviousProduct.Enabled = True
            ' The Previous tag is the start index one full page back, which the shared move
            ' handler passes straight back into this method.
            xcmdPreviousProduct.Tag = startIndex - NUMBERBUTTON_OF_PRODUCTNAME
        Else
            xcmdPreviousProduct.Enabled = False
        End If
        ' The counter i is 1-based, so it reaches NUMBERBUTTON_OF_PRODUCTNAME on the last button
        ' of the page. When the loop ends, it is one past the last filled button.
        i = 1
        tmpProductBtn = xcmdProduct1
        tmpProductBtn.BackColor = DefaultButtonColorA
        Dim StartRealIndex As Integer
        For rowIndex = startIndex To dtProductInFlexibleSet.Rows.Count - 1
            If i <= NUMBERBUTTON_OF_PRODUCTNAME Then
                tmpProductBtn.Enabled = True
                tmpProductBtn.Visible = True
                tmpProductBtn.BackColor = DefaultButtonColorA
                Dim strPic As String
                Dim bm As Bitmap
                ' Picture lookup order is ProductCode.jpg first, then the file named in
                ' ProductPictureClient. If neither file exists, the path becomes empty and the
                ' button shows text instead.
                strPic = ApplicationPath & dtProductInFlexibleSet.Rows(rowIndex)("ProductCode") & ".jpg"

                If File.Exists(strPic) Then
                Else
                    If IsDBNull(dtProductInFlexibleSet.Rows(rowIndex)("ProductPictureClient")) Then
                        strPic = ""
                    Else

                        strPic = ApplicationPath & dtProductInFlexibleSet.Rows(rowIndex)("ProductPictureClient")
                        If Not File.Exists(strPic) Then
                            strPic = ""
                        End If
                    End If
                End If


                If strPic = "" Then
                    bm = Nothing
                Else
                    ' A file that exists but cannot be read as an image falls back to the text
                    ' label rather than aborting the page.
                    Try
                        bm = New Bitmap(strPic)
                    Catch ex As Exception
                        bm = Nothing
                    End Try
                End If

                ' Without an image, the caption is the product name. When the amount is above 1 it
                ' gets the amount appended in brackets, for example "Coke[2]".
                If bm Is Nothing Then
                    tmpProductBtn.Text = dtProductInFlexibleSet.Rows(rowIndex)("ProductName")
                    If dtProductInFlexibleSet.Rows(rowIndex)("ProductAmount") > 1 Then
                        tmpProductBtn.Text &= "[" & Format(dtProductInFlexibleSet.Rows(rowIndex)("ProductAmount"), StringFormat_Amount) & "]"
                    End If

                    tmpProductBtn.Image = Nothing
                Else
                    ' The image is scaled to the button's size. The source bitmap is disposed at
                    ' once so the picture file is not held open.
                    tmpProductBtn.Image = ResizeImage(bm, tmpProductBtn.Width, tmpProductBtn.Height)
                    bm.Dispose()
                    tmpProductBtn.Text = ""
                End If

                ' Out-of-stock products stay visible with their row index in Tag but are disabled.
                ' They get the default colour and ignore ButtonColorCode.
                If dtProductInFlexibleSet.Rows(rowIndex)("IsOutOfStock") = 1 Then
                    tmpProductBtn.ButtonColorB = Me.DefaultButtonColorA
                    tmpProductBtn.Enabled = False
                    tmpProductBtn.Tag = rowIndex
                Else
                    ' A ButtonColorCode of 0 means no custom colour. Any other value is read as a
                    ' packed ARGB integer.
                    If dtProductInFlexibleSet.Rows(rowIndex)("ButtonColorCode") = 0 Then
                        tmpProductBtn.ButtonColorB = Me.DefaultButtonColorA
                    Else
                        tmpProductBtn.ButtonColorB = Color.FromArgb(dtProductInFlexibleSet.Rows(rowIndex)("ButtonColorCode"))
                    End If

                    ' ProductID -1 marks a padding row inserted by MoveToFlexibleGroup. It leaves
                    ' an empty, unclickable gap in the grid.
                    If dtProductInFlexibleSet.Rows(rowIndex)("ProductID") = -1 Then
                        tmpProductBtn.Tag = -1
                        tmpProductBtn.Enabled = False
                    Else
                        tmpProductBtn.Tag = rowIndex
                        tmpProductBtn.Enabled = True
                    End If

                End If
            Else
                ' The page is full, so the first row that did not fit becomes the start index for
                ' the Next button.
                If rowIndex < dtProductInFlexibleSet.Rows.Count Then
                    CanIncrease = True
                    StartRealIndex = rowIndex
                Else
                    CanIncrease = False
                End If
                Exit For
            End If
            tmpProductBtn = CType(pnlFlexibleProduct.GetNextControl(tmpProductBtn, True), MyXPButton.MyXPButton)
            i += 1
        Next

        If CanIncrease = True Then
            xcmdNextProduct.Enabled = True
            xcmdNextProduct.Tag = StartRealIndex
        Else
            xcmdNextProduct.Enabled = False
            ' On the last page, every button from position i to the end is cleared and tagged -1,
            ' so nothing from a previous page stays clickable.
            For C = i To NUMBERBUTTON_OF_PRODUCTNAME
                tmpProductBtn.Enabled = False
                tmpProductBtn.Text = ""
                tmpProductBtn.Image = Nothing
                tmpProductBtn.Tag = -1
                tmpProductBtn.BackColor = DefaultButtonColorA
                tmpProductBtn = CType(pnlFlexibleProduct.GetNextControl(tmpProductBtn, True), MyXPButton.MyXPButton)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Previous and Next share this handler; each button's Tag holds the row index its page starts
    ''' at.
    ''' </summary>
    Private Sub cmdMoveProduct_Click(ByVal sender As Object, ByVal e As EventArgs) Handles xcmdNextProduct.Click, xcmdPreviousProduct.Click
        LoadFlexibleProductButton(sender.Tag)
    End Sub

    ''' <summary>
    ''' Switches the product panel to the group at currentFlexibleSetIndex. It highlights that
    ''' group's button, reloads its products, lays them out by ButtonOrder and refreshes the group
    ''' label and amount boxes.
    ''' </summary>
    Private Sub MoveToFlexibleGroup()
        'init styleButtonFlx
        If pnlSetGroup.Visible = True Then
            Dim tmpBtn As MyXPButton.MyXPButton

            tmpBtn = xcmdSetGroup1
            For btnIndex = 0 To 4
                ' Only the visible page of five group buttons is scanned. The button whose Tag
                ' equals the current group index gets the active colour.
                If tmpBtn.Tag = currentFlexibleSetIndex Then
                    'ActiveStyle
                    tmpBtn.ButtonColorA = clsBtnColor.clActive
                Else
                    'NormalStyle
                    tmpBtn.ButtonColorA = clsBtnColor.clNormal
                End If
                tmpBtn = CType(pnlSetGroup.GetNextControl(tmpBtn, True), MyXPButton.MyXPButton)
            Next
        End If

        Dim _groupOfFlexibleSet As GroupOfFlexible_Data
        _groupOfFlexibleSet = groupOfFlexibleSetList(currentFlexibleSetIndex)

        Dim UseOBStyle As Boolean = True
        If UseOBStyle Then

            ' Products are fetched for the group's own sale mode first. The fallback below retries
            ' with the normal sale mode.
            dtProductInFlexibleSet = POSProductSQL.GetProductInFlexibleFavoriteForm(clsVariable.POSDBUtil, clsVariable.POSConn, _groupOfFlexibleSet.PGroupID, _flexProductID, _transDetail.SaleDate, _groupOfFlexibleSet.SaleMode)
            Select Case _groupOfFlexibleSet.SaleMode
                Case POSExePara.LockAddSaleMode.SALEMODE
                    'OK
                Case Else
                    'ถ้าไม่ใช่โหมดขาย , ให้ลอง GET Set อีกที 
                    If dtProductInFlexibleSet.Rows.Count = 0 Then
                        '2012-02-23 ถ้าเป็นโหมดอื่น และไม่ดึงเซ็ตตามโหมดมาได้ ให้ไปดึง Set โหมดอดได้
                        dtProductInFlexibleSet = POSProductSQL.GetProductInFlexibleFavoriteForm(clsVariable.POSDBUtil, clsVariable.POSConn, _groupOfFlexibleSet.PGroupID, _flexProductID, _transDetail.SaleDate, POSExePara.LockAddSaleMode.SALEMODE)
                    End If
            End Select

            ' Names are first switched to the customer-bill language, then adjusted for the
            ' current add-sale mode.
            SetProductNameBaseOnCurrentLanguageID(FrontUtil.clsUtilData.CurrentLangIDFor.ForCustomerBill, dtProductInFlexibleSet)
            SetProductNameBySaleModeForAddProductSizeAndFlexible(dtProductInFlexibleSet, _addSaleMode)

            'ถ้า Field ProductAmount ไม่มี แสดงว่าเป็น Po ที่เรียกใหม่ และ Version Phase นี้ ให้ Amount = 1 ไปก่อน
            If HasFieldInDataTable(dtOrderProductSetLinkField, "AmountInFlexiblePerUnit") = False Then
                For i = 0 To dtProductInFlexibleSet.Rows.Count - 1
                    dtProductInFlexibleSet.Rows(i)("ProductAmount") = 1
                Next
            End If

            ' The loop reads ButtonOrder from this copy while inserting blank rows into
            ' dtProductInFlexibleSet. TmpIndex tracks the matching position in the growing real
            ' table.
            Dim tmp As DataTable = dtProductInFlexibleSet.Copy
            Dim TmpIndex As Integer = 0
            Dim MaxButtonOrder As Integer
            Dim MinButtonOrder As Integer
            If tmp.Rows.Count > 0 Then
                ' MaxButtonOrder is the next slot number expected. It is capped at 1 so numbering
                ' starts at the first button.
                MaxButtonOrder = tmp.Rows(0)("ButtonOrder")
                MinButtonOrder = tmp.Rows(0)("ButtonOrder") \ NUMBERBUTTON_OF_PRODUCTNAME
                ' MinButtonOrder is the offset that shifts the first row's ButtonOrder to 1, so
                ' leading empty orders do not produce leading blanks.
                MinButtonOrder = tmp.Rows(0)("ButtonOrder") - 1
                If MaxButtonOrder > 1 Then
                    MaxButtonOrder = 1
                End If
            Else
                MaxButtonOrder = 0
                MinButtonOrder = 0
            End If
            ' Assumes rows arrive sorted by ButtonOrder; each gap between consecutive orders
            ' becomes blank rows. Example: orders 3 and 6 give Min 2; they shift to 1 and 4, so
            ' two blanks go in at indexes 1 and 2, and the second product lands on button 4.
            For i = 0 To tmp.Rows.Count - 1
                ' A ButtonOrder of 100000 ends the layout pass, so that row and every row after it
                ' keep their order without padding.
                If tmp.Rows(i)("ButtonOrder") = 100000 Then
                    Exit For
                End If
                With tmp.Rows(i)
                    .Item("ButtonOrder") = .Item("ButtonOrder") - MinButtonOrder
                    ' Inserts one placeholder per missing slot from MaxButtonOrder up to just
                    ' before this row's shifted order. Each placeholder's columns are set so
                    ' LoadFlexibleProductButton renders it as an empty, disabled button.
                    If MaxButtonOrder < tmp.Rows(i)("ButtonOrder") Then
                        For C As Integer = MaxButtonOrder To tmp.Rows(i)("ButtonOrder") - 1
                            Dim NewBlankRow As DataRow
                            NewBlankRow = dtProductInFlexibleSet.NewRow
                            NewBlankRow("ProductName") = ""
                            NewBlankRow("ProductAmount") = 0
                            NewBlankRow("ButtonColorCode") = 0
                            NewBlankRow("ProductID") = -1
                            NewBlankRow("IsOutOfStock") = 0
                            NewBlankRow("ButtonOrder") = MaxButtonOrder
                            dtProductInFlexibleSet.Rows.InsertAt(NewBlankRow, TmpIndex)
                            TmpIndex += 1
                            MaxButtonOrder += 1
                        Next
                    End If
                    MaxButtonOrder += 1
                End With
                ' This steps past the real row itself, which the inserted blanks have pushed
                ' further down the real table.
                TmpIndex += 1
            Next
        Else
            dtProductInFlexibleSet = POSProductSQL.GetProductInFlexible(clsVariable.POSDBUtil, clsVariable.POSConn, _groupOfFlexibleSet.PGroupID, _flexProductID, _transDetail.SaleDate, _groupOfFlexibleSet.SaleMode)
            Select Case _groupOfFlexibleSet.SaleMode
                Case POSExePara.LockAddSaleMode.SALEMODE
                    'OK
                Case Else
                    'ถ้าไม่ใช่โหมดขาย , ให้ลอง GET Set อีกที 
                    If dtProductInFlexibleSet.Rows.Count = 0 Then
                        '2012-02-23 ถ้าเป็นโหมดอื่น และไม่ดึงเซ็ตตามโหมดมาได้ ให้ไปดึง Set โหมดอดได้
                        dtProductInFlexibleSet = POSProductSQL.GetProductInFlexible(clsVariable.POSDBUtil, clsVariable.POSConn, _groupOfFlexibleSet.PGroupID, _flexProductID, _transDetail.SaleDate, POSExePara.LockAddSaleMode.SALEMODE)
                    End If
            End Select

            SetProductNameBaseOnCurrentLanguageID(FrontUtil.clsUtilData.CurrentLangIDFor.ForCustomerBill, dtProductInFlexibleSet)
            SetProductNameBySaleModeForAddProductSizeAndFlexible(dtProductInFlexibleSet, _addSaleMode)
        End If


        ' In count-down stock mode, names and the IsOutOfStock flag are updated from remaining
        ' stock before the buttons are drawn.
        If FrontUtil.clsUtilData.POSOutOfStockType = OutOfStockProduct.CountDownStock Then
            SetProductNameAndOutOfStockForOutOfStockCountdownStockType(clsVariable, dtProductInFlexibleSet)
        End If

        ' Each group change starts from the first product page.
        LoadFlexibleProductButton(0)
        ' The label shows a 1-based position, for example "(2/4) Drinks" for index 1 of four
        ' groups.
        lblFlexibleProductGroup.Text = "(" & currentFlexibleSetIndex + 1 & "/" & groupOfFlexibleSetList.Count & ") " & _groupOfFlexibleSet.SetGroupName

        ' A RequireAmount of zero or less means the group has no required count, so the remaining
        ' box shows "-".
        If _groupOfFlexibleSet.RequireAmount <= 0 Then
            txtAmountLeft.Text = "-"
        Else
            txtAmountLeft.Text = Format(_groupOfFlexibleSet.RequireAmount - _groupOfFlexibleSet.CurrentAddAmount, StringFormat_Amount)
        End If
        txtInputAmount.Text = Format(_groupOfFlexibleSet.CurrentAddAmount, StringFormat_Amount)

    End Sub

    ''' <summary>
    ''' Fills the five group buttons from groupOfFlexibleSetList, starting at startIndex. Each
    ''' button's Tag is set to its list index, or -1 for an empty slot. All colours are reset to
    ''' normal, so the active highlight is left to MoveToFlexibleGroup.
    ''' </summary>
    Private Sub LoadFlexibleSetGroup(ByVal startIndex As Integer)
        Dim CanIncrease As Boolean
        Dim i As Integer

        Dim tmpProductSetBtn As MyXPButton.MyXPButton

        Dim tmpGroupOfFlexibleSet As GroupOfFlexible_Data
        ' Paging buttons appear only when there are more groups than the five slots can hold.
        If groupOfFlexibleSetList.Count > 5 Then
            xcmdPreviousGroup.Visible = True
            xcmdNextGroup.Visible = True
        Else
            xcmdPreviousGroup.Visible = False
            xcmdNextGroup.Visible = False
        End If

        If startIndex > 0 Then
            'Prev
            xcmdPreviousGroup.Enabled = True
            xcmdPreviousGroup.Tag = startIndex - 5
        Else
            xcmdPreviousGroup.Enabled = False
        End If

        i = 0
        tmpProductSetBtn = xcmdSetGroup1
        Dim StartRealIndex As Integer
        For ii = startIndex To groupOfFlexibleSetList.Count - 1
            ' Here i is 0-based, so positions 0 to 4 map to the five group buttons.
            If i <= 4 Then
                tmpGroupOfFlexibleSet = groupOfFlexibleSetList(ii)
                tmpProductSetBtn.Enabled = True
                tmpProductSetBtn.Visible = True
                tmpProductSetBtn.ButtonColorA = clsBtnColor.clNormal
                ' A group without a name is labelled by its group number.
                If tmpGroupOfFlexibleSet.SetGroupName <> "" Then
                    tmpProductSetBtn.Text = tmpGroupOfFlexibleSet.SetGroupName
                Else
                    tmpProductSetBtn.Text = Format(tmpGroupOfFlexibleSet.SetGroupNo, "0")
                End If
                tmpProductSetBtn.Tag = ii
                tmpProductSetBtn = CType(pnlSetGroup.GetNextControl(tmpProductSetBtn, True), MyXPButton.MyXPButton)
            Else
                If ii < groupOfFlexibleSetList.Count Then
                    CanIncrease = True
                    StartRealIndex = ii
                Else
                    CanIncrease = False
                End If
                Exit For
            End If
            i += 1
        Next

        If CanIncrease Then
            xcmdNextGroup.Enabled = True
            xcmdNextGroup.Tag = StartRealIndex
        Else
            xcmdNextGroup.Enabled = False
            ' Leftover slots stay visible but are disabled, blank and tagged -1. The click handler
            ' ignores that tag.
            For C = i To 4
                tmpProductSetBtn.Visible = True
                tmpProductSetBtn.Enabled = False
                tmpProductSetBtn.ButtonColorA = clsBtnColor.clNormal
                tmpProductSetBtn.Text = ""
                tmpProductSetBtn.Tag = -1
                tmpProductSetBtn = CType(pnlSetGroup.GetNextControl(tmpProductSetBtn, True), MyXPButton.MyXPButton)
            Next

        End If

    End Sub


    ''' <summary>
    ''' Both group paging buttons carry the start index of their target page in Tag.
    ''' </summary>
    Private Sub xcmdMoveFlexibleGroup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles xcmdPreviousGroup.Click, xcmdNextGroup.Click
        LoadFlexibleSetGroup(sender.Tag)
    End Sub


    ''' <summary>
    ''' A Tag of -1 marks an empty slot, so clicking it does nothing.
    ''' </summary>
    Private Sub xcmdSetGroup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles xcmdSetGroup1.Click, xcmdSetGroup2.Click, xcmdSetGroup3.Click, xcmdSetGroup4.Click, xcmdSetGroup5.Click
        If sender.tag <> -1 Then
            currentFlexibleSetIndex = sender.Tag
            MoveToFlexibleGroup()
        End If
    End Sub

End Class
