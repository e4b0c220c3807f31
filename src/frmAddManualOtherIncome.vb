' A point-of-sale dialog for adding, viewing and removing the "other income" charges of one
' transaction. On Load it builds a working list from the transaction's existing entries, fills six
' paged selection buttons from a table of available manual charges, and draws one table row per
' list entry. A selection button adds or updates an entry with the keypad quantity through
' OtherIncomeModule, then redraws that row and the total. Delete either voids a non-manual entry
' in the database after confirmation and staff authorization, or removes a manual entry from the
' list, the table and the database. Callers read the working list and the change flag through the
' two read-only properties.
Imports POSTypeClass
Imports FrontCenterObjectLib
Imports POSCAsianFeature.FrontCenterModule
Imports pRoMiSeUtil.pRoMiSeUtil
Imports FrontUtil
Imports FrontUtil.clsUtilData
Imports FrontUtil.POSLanguageFunction
Imports POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage
Imports POSRedeemPointModule.POSRedeemPointFeatureModule
Imports POSManagePTTFeatureModule.POSManagePTTFeature
Imports POSPrintJobOrderModule.POSPrintJobOrder
Imports POSCreateCouponVoucherNoModule.POSCreateCouponVoucherNoFeature
Imports POSAuthorizeAndMessageModule
Imports clsAdjustFormAndControl.AdjustForm
Friend Class frmAddManualOtherIncome
    ''' <summary>
    ''' The transaction being edited; its OtherIncomeList seeds the working list, and its
    ''' TransactionID and ComputerID key every database call made here.
    ''' </summary>
    Private _transDetail As Data_TransactionDetail
    Private clsVariable As ClassGlobalVariable
    ''' <summary>
    ''' Design-time size, scaled to the current screen resolution in the constructor.
    ''' </summary>
    Private Const FORM_WIDTH = 904
    Private Const FORM_HEIGHT = 593
    Private currentSelectIndex As Integer


    ''' <summary>
    ''' Returns the working list field itself, so callers see every add, delete and status change
    ''' made in this form.
    ''' </summary>
    Public ReadOnly Property AddOtherIncomeList() As List(Of Data_OtherIncome)
        Get
            Return manualOtherIncomeList
        End Get
    End Property

    ''' <summary>
    ''' True once any add or delete has gone through since Load reset the flag.
    ''' </summary>
    Public ReadOnly Property HasChangeOtherIncomeData() As Boolean
        Get
            Return bolUpdateOtherIncome
        End Get
    End Property

    Public Sub New(ByVal clsGlobalVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        clsVariable = clsGlobalVariable
        SetControlPropertyInForm()


        ' The form is resized first, then the form and the two containers that hold the buttons
        ' and the table have their controls scaled.
        Me.Size = AdjustSizeByScreenResolution(New System.Drawing.Size(FORM_WIDTH, FORM_HEIGHT))
        AdjustControlByScreenResolution(Me)
        AdjustControlByScreenResolution(grbAddOtherIncome)
        AdjustControlByScreenResolution(pnlOtherIncome)

        ' Only stored here; all data loading waits for the Load handler.
        _transDetail = transDetail
    End Sub

#Region "Draw Control(Table/Button)"
    Private Sub SetControlPropertyInForm()
        SetTextInControl()
    End Sub

    'Set Text เลือกตามภาษา 
    Private Sub SetTextInControl()
        'Form header
        lblHeader.Text = POSLanguageFunction.GetLanguageText(56, 20, "ค่าใช้จ่ายอื่น ๆ")

        'Group box header
        lblOtherIncomeHeader.Text = GetLanguageText(56, 21, "รายการที่เลือก")

        'Column
        txtColOtherIncome.Text = GetLanguageText(56, 22, "รายการ")
        ' The amount column and the keypad label share the same language text (56, 30).
        txtColOhterIncomeAmount.Text = GetLanguageText(56, 30, "จำนวน")
        txtColOtherIncomePrice.Text = GetLanguageText(56, 29, "จำนวนเงิน")
        ' Prices come from calculated values, so this column cannot be edited.
        txtColOtherIncomePrice.Editable = False
        cmdColDelete.Text = GetLanguageText(56, 23, "ลบ")

        'Textbox label
        lblOtherIncomeTotalPrice.Text = GetLanguageText(56, 24, "จำนวนเงินทั้งหมด :")
        lblAddAmount.Text = GetLanguageText(56, 30, "จำนวน")
        cmdClose.Text = POSLanguageFunction.GetLanguageText(56, 25, "Close")
        Me.Text = POSLanguageFunction.GetLanguageText(56, 26, "เพิ่ม-แก้ไขค่าใช้จ่ายอื่น ๆ")
    End Sub

#End Region

#Region "LoadOtherIncome And NagigationButton"
    ''' <summary>
    ''' Buttons per page, matching cmdOtherIncome1 to cmdOtherIncome6 handled by
    ''' cmdOtherIncome_Click.
    ''' </summary>
    Private Const NUMBERBUTTON_OF_OTHERINCOME = 6
    ''' <summary>
    ''' Set in InitialManualOtherIncomeDataTableAndCurrentOtherIncomeList; LoadOtherIncome and
    ''' AddManualOtherIncome both index into it, so it must be filled first.
    ''' </summary>
    Private dtOtherIncome As DataTable 'เก็บรายการ Other Income ของสถานที่นั้น

    ''' <summary>
    ''' Fills up to six buttons from startIndex and sets the paging buttons. It walks the buttons
    ''' with GetNextControl, so the panel's tab order must follow button order. Example with 14
    ''' rows: start 0 shows rows 0 to 5, hits the seventh slot at index 6 and enables Next with Tag
    ''' 6. Start 12 shows rows 12 and 13, ends the loop early, disables Next and blanks the last
    ''' four buttons.
    ''' </summary>
    Private Sub LoadOtherIncome(ByVal startIndex As Integer)
        Dim haveOtherIncome As Boolean = False

        'if current page is first page, disbale move to previous button
        If startIndex > 0 Then
            cmdPreviousOtherIncome.Enabled = True
            ' Previous points one page back, e.g. start 6 gives Tag 0.
            cmdPreviousOtherIncome.Tag = startIndex - NUMBERBUTTON_OF_OTHERINCOME
        Else
            cmdPreviousOtherIncome.Enabled = False
        End If

        Dim iCount As Integer = 1
        Dim cmdOtherIncome As MyXPButton.MyXPButton = cmdOtherIncome1
        Dim index As Integer
        For index = startIndex To dtOtherIncome.Rows.Count - 1
            If iCount > NUMBERBUTTON_OF_OTHERINCOME Then
                ' Reaching a seventh slot inside the loop means at least one row remains beyond
                ' this page.
                If index < dtOtherIncome.Rows.Count Then
                    haveOtherIncome = True
                Else
                    haveOtherIncome = False
                End If
                Exit For
            End If
            cmdOtherIncome.Enabled = True
            cmdOtherIncome.Text = dtOtherIncome.Rows(index)("DisplayName")
            cmdOtherIncome.ButtonColorB = clsBtnColor.clDept
            ' The row index into dtOtherIncome, passed on to AddManualOtherIncome when clicked.
            cmdOtherIncome.Tag = index
            cmdOtherIncome = pnlOtherIncome.GetNextControl(cmdOtherIncome, True)
            iCount = iCount + 1
        Next

        'set navigate button(next page)
        If haveOtherIncome = True Then
            cmdNextOtherIncome.Enabled = True
            ' index is the first row not shown, so it becomes the start of the next page.
            cmdNextOtherIncome.Tag = index
        Else
            cmdNextOtherIncome.Enabled = False
            'if no more dept button, disable other dept button
            For i As Integer = iCount To NUMBERBUTTON_OF_OTHERINCOME
                cmdOtherIncome.Text = ""
                cmdOtherIncome.ButtonColorB = clsBtnColor.clDept
                cmdOtherIncome.Enabled = False
                cmdOtherIncome.Tag = -1
                cmdOtherIncome = pnlOtherIncome.GetNextControl(cmdOtherIncome, True)
            Next
        End If
    End Sub
#End Region

#Region "Insert OtherIncomeHasSaleDetail into TableListview"
    ''' <summary>
    ''' Column positions in each row; column 0 holds an empty leading cell.
    ''' </summary>
    Private Const POSITION_OTHERINCOMENAME = 1
    Private Const POSITION_OTHERINCOMEAMOUNT = 2
    Private Const POSITION_OTHERINCOMEPRICE = 3
    Private Const POSITION_DELETEOTHERINCOME = 4
    ''' <summary>
    ''' With indexInList -1 a new five-cell row is appended; otherwise the name, amount and price
    ''' cells of the existing row at that index are overwritten. Table rows must stay aligned
    ''' one-to-one with manualOtherIncomeList, since that index is shared with the list.
    ''' </summary>
    Private Sub InsertOtherIncomeDetailIntoTableListview(ByVal indexInList As Integer, ByVal otherIncomeName As String, ByVal otherIncomeAmount As String, ByVal otherIncomeTotalPrice As String, ByVal otherIncomeStatus As Integer)
        Dim newRow As XPTable.Models.Row = New XPTable.Models.Row()
        If indexInList = -1 Then
            newRow.Cells.Add(New XPTable.Models.Cell(""))
            newRow.Cells.Add(New XPTable.Models.Cell(otherIncomeName))
            newRow.Cells.Add(New XPTable.Models.Cell(otherIncomeAmount))
            newRow.Cells.Add(New XPTable.Models.Cell(otherIncomeTotalPrice))
            newRow.Cells.Add(New XPTable.Models.Cell(POSLanguageFunction.GetLanguageText(33, 21, "ลบ")))

            Me.xptDisplayOtherIncomeDetail.TableModel.Rows.Add(newRow)
        Else
            ' Updating keeps the row's existing delete button state and color.
            newRow = xptDisplayOtherIncomeDetail.TableModel.Rows(indexInList)

            newRow.Cells(POSITION_OTHERINCOMENAME).Text = otherIncomeName
            newRow.Cells(POSITION_OTHERINCOMEAMOUNT).Text = otherIncomeAmount
            newRow.Cells(POSITION_OTHERINCOMEPRICE).Text = otherIncomeTotalPrice
        End If

        'if OtherIncomeHasSaleDetail was order or void item from kitchen, set color new row is read
        Select Case otherIncomeStatus
            ' Status 3 is what DeleteOtherIncome writes on void, so entries voided earlier look
            ' the same as those voided in this session once reloaded.
            Case 3, 4
                newRow.Cells(POSITION_DELETEOTHERINCOME).Enabled = False
                newRow.ForeColor = System.Drawing.Color.Red
        End Select
    End Sub

#End Region

#Region "AddManualOtherIncome"
    Private Sub cmdOtherIncome_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOtherIncome1.Click, cmdOtherIncome2.Click, cmdOtherIncome3.Click, cmdOtherIncome4.Click, cmdOtherIncome5.Click, cmdOtherIncome6.Click
        ' Tag -1 marks a blank button left by LoadOtherIncome.
        If sender.Tag <> -1 Then
            Call AddManualOtherIncome(sender.tag)
        End If
    End Sub

    ''' <summary>
    ''' Both paging buttons carry the start index of the page they lead to in Tag.
    ''' </summary>
    Private Sub cmdMoveToCashOutDept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNextOtherIncome.Click, cmdPreviousOtherIncome.Click
        LoadOtherIncome(CInt(sender.Tag))
    End Sub
    Private manualOtherIncomeList As List(Of Data_OtherIncome)
    ''' <summary>
    ''' Adds a charge with the keypad quantity. The new ID is the larger of the next IDs from the
    ''' transaction list and the working list, so it clashes with neither; e.g. 5 and 7 give 7.
    ''' After the database call, indexInList -1 is read as an entry appended to the end of the list,
    ''' and any other value as the position of an updated entry.
    ''' </summary>
    Private Sub AddManualOtherIncome(ByVal addIndex As Integer)
        'if addIndex = -1 mean select empty other income
        If addIndex >= dtOtherIncome.Rows.Count Then Exit Sub

        Dim newIncomeID As Integer = Data_OtherIncome.GetNewIncomeID(_transDetail.OtherIncomeList)
        Dim newManualIncomeID As Integer = Data_OtherIncome.GetNewIncomeID(manualOtherIncomeList)
        If newManualIncomeID < newIncomeID Then newManualIncomeID = newIncomeID

        Dim indexInList As Integer = -1

        ' Non-numeric keypad input falls back to one unit.
        If IsNumeric(txtAddAmount.Text) = False Then txtAddAmount.Text = "1"
        ' CInt rounds to the nearest integer with ties to even, so "2.5" gives 2 and "3.5" gives
        ' 4, and a value past the Integer range throws OverflowException.
        Dim otherIncomeAmount As Decimal = CInt(txtAddAmount.Text)
        ' A False result leaves the list, the table, the total and the change flag untouched.
        If OtherIncomeModule.AddOrUpdateOtherIncomeIntoDB(clsVariable, _transDetail, dtOtherIncome.Rows(addIndex), False, newManualIncomeID, otherIncomeAmount, 0, indexInList, manualOtherIncomeList) = False Then Exit Sub

        Dim objOtherIncomeDetail As Data_OtherIncome
        If indexInList = -1 Then
            objOtherIncomeDetail = manualOtherIncomeList(manualOtherIncomeList.Count - 1)
        Else
            objOtherIncomeDetail = manualOtherIncomeList(indexInList)
        End If

        ' The displayed price is price plus VAT; the amount cell shows the quantity just entered.
        ' Status 1 keeps the row out of the red void styling.
        Call InsertOtherIncomeDetailIntoTableListview(indexInList, _
        objOtherIncomeDetail.IncomeDisplayName, _
        Format(otherIncomeAmount, StringFormat_Amount), _
        Format(objOtherIncomeDetail.IncomePrice + objOtherIncomeDetail.IncomeVAT, StringFormat_Price), 1)

        Call CalculateTotalManualOtherIncome()
        bolUpdateOtherIncome = True
        ' Runs the Clear handler so the keypad returns to 1 for the next add.
        cmdKeyPadClear.PerformClick()
    End Sub
#End Region

#Region "Delete Other Income"
    Private Sub xptDisplayOtherIncomeDetail_CellButtonClicked(ByVal sender As Object, ByVal e As XPTable.Events.CellButtonEventArgs) Handles xptDisplayOtherIncomeDetail.CellButtonClicked
        'Get index of selected item and perform some action                
        Dim colIndex As Integer = e.Column
        ' Only the delete column reacts; clicks on other button cells are ignored.
        If colIndex = POSITION_DELETEOTHERINCOME Then
            DeleteOtherIncome(e.Cell.Row.Index)
        End If
    End Sub

    ''' <summary>
    ''' Uses the table row index as the list index, relying on the row-to-list alignment. A
    ''' non-manual entry is voided and stays in both list and table; a manual entry is removed from
    ''' both.
    ''' </summary>
    Private Sub DeleteOtherIncome(ByVal indexInList As Integer)
        If xptDisplayOtherIncomeDetail.TableModel.Rows.Count = 0 Then Exit Sub

        Dim objOtherIncomeDetail = manualOtherIncomeList.Item(indexInList)
        If objOtherIncomeDetail.IsManualIncome = False Then
            Dim objOtherIncomeDeleteAuthorize As Data_POSAuthorize = New Data_POSAuthorize()

            ' Choosing No leaves everything unchanged.
            If ConfirmDialog(GetLanguageText(56, 27, "คุณต้องการยกเลิกการคิดค่าใช้จ่ายที่เลือกใช่หรือไม่"), GetLanguageText(56, 28, "ยกเลิกการคิดค่าใช้จ่าย")) = Windows.Forms.DialogResult.No Then Exit Sub

            Dim reqNote As Boolean
            ' The shop setting decides whether the authorizing staff member must enter a note.
            If POSShopProperty("RequiredNoteForVoidOrder") = 1 Then reqNote = True Else reqNote = False
            objOtherIncomeDeleteAuthorize = AuthorizeStaffPermission(clsVariable.POSDBUtil, clsVariable.POSConn, clsUtilData.POSStaffData.iStaffID, "Void_Order_Item", True, reqNote, 2)
            ' An authorize staff ID of -1 means permission was not granted, so nothing is voided.
            If objOtherIncomeDeleteAuthorize.AuthorizeStaffID = -1 Then Exit Sub

            ' The void time comes from the database server clock, not the local machine.
            Dim voidDateTime As String = FormatDateTimeForMySQL(POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn))
            OtherIncomeSQL.VoidOtherIncomeDetail(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TransactionID, _transDetail.ComputerID, objOtherIncomeDetail.IncomeID, 3, _
                                                           objOtherIncomeDeleteAuthorize.AuthorizeStaffID, objOtherIncomeDeleteAuthorize.AllReasonText, voidDateTime)

            ' The list entry keeps status 3 and stays in the list, so the total is recalculated
            ' from a list that still includes it.
            objOtherIncomeDetail.IncomeStatus = 3
            xptDisplayOtherIncomeDetail.TableModel.Rows(indexInList).Cells(POSITION_DELETEOTHERINCOME).Enabled = False
            xptDisplayOtherIncomeDetail.TableModel.Rows(indexInList).ForeColor = System.Drawing.Color.Red
        Else
            ' IncomeID -1 means the entry has no database row, so only the list and table are
            ' updated.
            If objOtherIncomeDetail.IncomeID <> -1 Then
                OtherIncomeSQL.DeleteOtherIncomeDetail(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TransactionID, _transDetail.ComputerID, CStr(objOtherIncomeDetail.IncomeID))
            End If
            ' List and table lose the same index so their alignment holds.
            manualOtherIncomeList.RemoveAt(indexInList)
            xptDisplayOtherIncomeDetail.TableModel.Rows.RemoveAt(indexInList)
        End If
        Call CalculateTotalManualOtherIncome()
        bolUpdateOtherIncome = True
    End Sub

    ''' <summary>
    ''' OtherIncomeModule returns price and VAT separately for the working list, and the text box
    ''' shows their sum; e.g. price 100 and VAT 7 display as 107 in the price format.
    ''' </summary>
    Private Sub CalculateTotalManualOtherIncome()
        'Display total price on OrderDetailListview User             
        Dim totalOtherIncomePrice, totalOtherIncomeVAT As Decimal
        OtherIncomeModule.CalculateOtherIncomePrice(clsVariable, _transDetail.TransactionID, _transDetail.ComputerID, manualOtherIncomeList, totalOtherIncomePrice, totalOtherIncomeVAT, _transDetail.TransactionSummary)
        totalOtherIncomePrice = totalOtherIncomePrice + totalOtherIncomeVAT
        txtOtherIncomeTotalPrice.Text = Format(totalOtherIncomePrice, clsUtilData.StringFormat_Price)
    End Sub
#End Region


    ''' <summary>
    ''' dtOtherIncome must be set before LoadOtherIncome(0) reads it. The working list is filled
    ''' through Data_OtherIncome.CopyOtherIncomeData from the transaction's entries, and rows are
    ''' then added in list order so row index equals list index.
    ''' </summary>
    Private Sub InitialManualOtherIncomeDataTableAndCurrentOtherIncomeList()
        dtOtherIncome = OtherIncomeModule.GetManualOtherIncomeDataTable(_transDetail)
        manualOtherIncomeList = New List(Of Data_OtherIncome)
        Dim objOtherIncomeDetail As Data_OtherIncome
        For Each objOtherIncomeDetail In _transDetail.OtherIncomeList
            Call manualOtherIncomeList.Add(Data_OtherIncome.CopyOtherIncomeData(objOtherIncomeDetail))
        Next
        Call LoadOtherIncome(0)

        Dim str As String
        'LoadOtherIncomeFromDB
        xptDisplayOtherIncomeDetail.TableModel.Rows.Clear()
        For Each objOtherIncomeDetail In manualOtherIncomeList
            ' The "** " prefix marks entries that are not manual, the ones DeleteOtherIncome voids
            ' instead of removing.
            If objOtherIncomeDetail.IsManualIncome = False Then str = "** " & objOtherIncomeDetail.IncomeDisplayName Else str = objOtherIncomeDetail.IncomeDisplayName
            Call InsertOtherIncomeDetailIntoTableListview(-1, str, Format(objOtherIncomeDetail.IncomeAmount, StringFormat_Amount), Format(objOtherIncomeDetail.IncomePrice + objOtherIncomeDetail.IncomeVAT, StringFormat_Price), objOtherIncomeDetail.IncomeStatus)
        Next
        'then update total price

        Call CalculateTotalManualOtherIncome()
    End Sub

    ''' <summary>
    ''' Set by AddManualOtherIncome and DeleteOtherIncome, and reset by the Load handler.
    ''' </summary>
    Private bolUpdateOtherIncome As Boolean
    ''' <summary>
    ''' Closing does not undo database writes already made by add or delete.
    ''' </summary>
    Private Sub xcmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub frmAddManualOtherIncome_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        InitialManualOtherIncomeDataTableAndCurrentOtherIncomeList()
        txtAddAmount.Text = "1"
        txtAddAmount.SelectAll()
        ' Reset after initialization so loading the existing entries is not counted as a change.
        bolUpdateOtherIncome = False
    End Sub


#Region "Number KeyPad"
    ''' <summary>
    ''' Clear restores 1 rather than emptying the box, so the next add defaults to one unit.
    ''' </summary>
    Private Sub cmdKeyPadClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadClear.Click
        txtAddAmount.Text = "1"
        txtAddAmount.SelectAll()
    End Sub
    ''' <summary>
    ''' Each digit button inserts its digit only while the text is shorter than MaxLength, which
    ''' bounds the value CInt later converts.
    ''' </summary>
    Private Sub cmdKeyPadZero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadZero.Click
        If Len(txtAddAmount.Text) < txtAddAmount.MaxLength Then
            pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtAddAmount, "0")
        End If
    End Sub

    Private Sub cmdKeyPadNine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadNine.Click
        If Len(txtAddAmount.Text) < txtAddAmount.MaxLength Then
            pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtAddAmount, "9")
        End If
    End Sub
    Private Sub cmdKeyPadEight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadEight.Click
        If Len(txtAddAmount.Text) < txtAddAmount.MaxLength Then
            pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtAddAmount, "8")
        End If
    End Sub
    Private Sub cmdKeyPadSeven_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadSeven.Click
        If Len(txtAddAmount.Text) < txtAddAmount.MaxLength Then
            pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtAddAmount, "7")
        End If
    End Sub

    Private Sub cmdKeyPadSix_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadSix.Click
        If Len(txtAddAmount.Text) < txtAddAmount.MaxLength Then
            pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtAddAmount, "6")
        End If
    End Sub
    Private Sub cmdKeyPadFive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadFive.Click
        If Len(txtAddAmount.Text) < txtAddAmount.MaxLength Then
            pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtAddAmount, "5")
        End If
    End Sub

    Private Sub cmdKeyPadFour_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadFour.Click
        If Len(txtAddAmount.Text) < txtAddAmount.MaxLength Then
            pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtAddAmount, "4")
        End If
    End Sub

    Private Sub cmdKeyPadThree_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadThree.Click
        If Len(txtAddAmount.Text) < txtAddAmount.MaxLength Then
            pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtAddAmount, "3")
        End If
    End Sub
    Private Sub cmdKeyPadTwo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadTwo.Click
        If Len(txtAddAmount.Text) < txtAddAmount.MaxLength Then
            pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtAddAmount, "2")
        End If
    End Sub
    Private Sub cmdKeyPadOne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadOne.Click
        If Len(txtAddAmount.Text) < txtAddAmount.MaxLength Then
            pRoMiSeUtil.pRoMiSeUtil.InsertKeyPadTextIntoTextBox(txtAddAmount, "1")
        End If
    End Sub

#End Region

End Class
