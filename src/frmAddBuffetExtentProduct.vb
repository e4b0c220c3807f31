Imports POSTypeClass
Imports POSDBSQLFront
Imports POSOrderProcessSQL
Imports FrontUtil
Imports XPTable.Models
Imports clsAdjustFormAndControl.AdjustForm


''' <summary>
''' Dialog that shows a buffet transaction's overtime charges, asks for any missing unit price, and
''' reports through ClickCancel whether staff confirmed.
''' </summary>
Friend Class frmAddBuffetExtentProduct

#Region "Variable"
    Dim clsVariable As ClassGlobalVariable

    Private _clickCancel As Boolean

    '' Transaction Detail
    Private _transDetail As Data_TransactionDetail

    '' For Buffet Order List
    Private _buffetExtentList As List(Of BuffetCalculateExtentProduct_Data)

    '' Set current time
    Private _currentTime As Date

    '' Set time different
    Private _diffTime As Integer

    '' Set transaction buffet time
    Private _transactionBuffetTime As Integer

#End Region

    '--------------------------------------------------------------------------------------------'
    '   Constructor
    '       for initial form control and variable
    '-------------------------------------------------------------------------------------------- '
#Region "Constructor"

    ''' <summary>
    ''' Base form size before it is scaled to the screen resolution.
    ''' </summary>
    Private Const FORM_WIDTH As Integer = 783
    Private Const FORM_HEIGHT As Integer = 616

    ''' <summary>
    ''' Cell positions within a row; position 0 holds the row number.
    ''' </summary>
    Private Const POSITION_BUFFETPRODUCT As Integer = 1
    Private Const POSITION_EXTENTPRODUCT As Integer = 2
    Private Const POSITION_EXTENTAMOUNT As Integer = 3
    Private Const POSITION_EXTENTPRICEPERUNIT As Integer = 4
    Private Const POSITION_EXTENTTOTALPRICE As Integer = 5

    ''' <summary>
    ''' Create class contructor
    ''' </summary>
    ''' <param name="clsGlobal">Class global variable</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal clsGlobal As ClassGlobalVariable, _
                   ByVal transDetail As Data_TransactionDetail, _
                   ByVal currentTime As Date, _
                   ByVal diffTime As Integer, _
                   ByVal transactionBuffetTime As Integer, _
                   ByVal buffetExtentList As List(Of BuffetCalculateExtentProduct_Data))
        ' form designer
        InitializeComponent()
        clsVariable = clsGlobal

        ' Set Resolution Screen
        SetControlPropertyInForm()
        ' The form and its controls are scaled after the language texts are set.
        Me.Size = AdjustSizeByScreenResolution(New Size(FORM_WIDTH, FORM_HEIGHT))
        AdjustControlByScreenResolution(Me)

        '' Transaction Detail
        _transDetail = transDetail

        '' Buffet Extent Product List
        _buffetExtentList = buffetExtentList

        '' Current time
        _currentTime = currentTime

        '' Set time different
        _diffTime = diffTime

        '' Set transaction buffet time
        _transactionBuffetTime = transactionBuffetTime

    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    ''' True unless OK was pressed and every missing price was entered.
    ''' </summary>
    Public ReadOnly Property ClickCancel() As Boolean
        Get
            Return _clickCancel
        End Get
    End Property

    ''' <summary>
    ''' This is the same list object passed to the constructor, holding any prices filled in by the
    ''' price check.
    ''' </summary>
    Public ReadOnly Property BuffetExtentProductOrderList() As List(Of BuffetCalculateExtentProduct_Data)
        Get
            Return _buffetExtentList
        End Get
    End Property


#End Region

    '--------------------------------------------------------------------------------------------'
    '   Private Sub        InsertBuffetExtentDataIntoTableListview()
    '       for insert buffet extent data into table listview
    '-------------------------------------------------------------------------------------------- '
#Region "InsertBuffetExtentDataIntoTableListview"

    ''' <summary>
    ''' For insert buffet extent data into table listview
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InsertBuffetExtentDataIntoTableListview(ByVal updateIndex As Integer, _
                                ByVal buffetProduct As String, _
                                ByVal extentProduct As String, _
                                ByVal extentAmount As Decimal, _
                                ByVal extentPricePerUnit As Decimal, _
                                ByVal extentTotalPrice As Decimal)

        Dim extentAmountStr As String
        Dim extentPricePerUnitStr As String
        Dim extentTotalPriceStr As String

        ' A negative amount is shown as "-" instead of a number.
        If extentAmount < 0 Then
            extentAmountStr = "-"
        Else
            extentAmountStr = Format(extentAmount, clsUtilData.StringFormat_Amount)
        End If

        ' -1 marks a price that is not set yet; it is shown as an empty cell.
        If extentPricePerUnit <> -1 Then
            extentPricePerUnitStr = Format(extentPricePerUnit, clsUtilData.StringFormat_Price)
        Else
            extentPricePerUnitStr = ""
        End If

        ' A total of -1 is shown as an empty cell, the same as the unit price.
        If extentTotalPrice <> -1 Then
            extentTotalPriceStr = Format(extentTotalPrice, clsUtilData.StringFormat_Price)
        Else
            extentTotalPriceStr = ""
        End If

        '' Add new row
        If updateIndex = -1 Then
            ' Add new row and set value for each cell
            Dim newRow As New Row
            xptExtentProduct.TableModel.Rows.Add(newRow)

            ' Add extent product data into table
            newRow.Cells.Add(New XPTable.Models.Cell(CStr(xptExtentProduct.TableModel.Rows.Count) & "."))
            newRow.Cells.Add(New XPTable.Models.Cell(buffetProduct))
            newRow.Cells.Add(New XPTable.Models.Cell(extentProduct))
            newRow.Cells.Add(New XPTable.Models.Cell(extentAmountStr))
            newRow.Cells.Add(New XPTable.Models.Cell(extentPricePerUnitStr))
            newRow.Cells.Add(New XPTable.Models.Cell(extentTotalPriceStr))

        Else
            ' Update row and set value for each cell
            Dim updateRow As Row = xptExtentProduct.TableModel.Rows(updateIndex)
            ' These indices must match the column order in cmlExtentProduct, where index 0 is the
            ' row-number column.
            updateRow.Cells(POSITION_BUFFETPRODUCT).Text = buffetProduct
            updateRow.Cells(POSITION_EXTENTPRODUCT).Text = extentProduct
            updateRow.Cells(POSITION_EXTENTAMOUNT).Text = extentAmountStr
            updateRow.Cells(POSITION_EXTENTPRICEPERUNIT).Text = extentPricePerUnitStr
            updateRow.Cells(POSITION_EXTENTTOTALPRICE).Text = extentTotalPriceStr

        End If

    End Sub

#End Region

    '--------------------------------------------------------------------------------------------'
    '   Private Sub        InitialBuffetExtentProductFeeDetail
    '       for initial extent product data into table listview
    '-------------------------------------------------------------------------------------------- '
#Region "InitialBuffetExtentProductFeeDetail"

    ''' <summary>
    ''' for initial extent product data into table listview
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitialBuffetExtentProductFeeDetail()

        '' Set transaction name
        If clsUtilData.POSCurrentInterface = ShopType.ForTable Then
            '' For table
            txtTransactionName.Text = POSManageTransaction.GetTableName(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TableID)
        Else
            '' For cashier
            If _transDetail.QueueName <> "" Then
                txtTransactionName.Text = _transDetail.QueueName
            Else
                txtTransactionName.Text = _transDetail.TransacionName
            End If
        End If

        '' Set transaction time
        If _transDetail.BeginTime = Nothing Then
            txtBeginTime.Text = ""
            txtEndTime.Text = ""
        Else
            Dim transactionEndTime As Date
            txtBeginTime.Text = Format(_transDetail.BeginTime, clsUtilData.StringFormat_Time)
            ' The end time is the start time plus the buffet minutes, for example 18:00 plus 90
            ' gives 19:30.
            transactionEndTime = _transDetail.BeginTime.AddMinutes(_transactionBuffetTime)
            txtEndTime.Text = Format(transactionEndTime, clsUtilData.StringFormat_Time)
        End If

        '' Set buffet time
        txtBuffetTime.Text = Format(_transactionBuffetTime, clsUtilData.StringFormat_Amount)

        '' Set difference time
        txtDiffTime.Text = Format(_diffTime, clsUtilData.StringFormat_Amount)

        ' The table and total are filled after the header fields, from the list as it is at load
        ' time.
        RefreshBuffetExtentList()

    End Sub

    Private Sub RefreshBuffetExtentList()

        Dim totalPrice As Decimal = 0

        '' Clear Extent Product List
        xptExtentProduct.TableModel.Rows.Clear()

        '' Add extent product order list into table list view
        For Each extentOrder As BuffetCalculateExtentProduct_Data In _buffetExtentList
            '' Add extent into List view table
            InsertBuffetExtentDataIntoTableListview(-1, extentOrder.BuffetProductName, extentOrder.ExtentProductName, extentOrder.ExtentTotalAmount, extentOrder.ExtentPricePerUnit, extentOrder.ExtentTotalPrice)

            '' Calculate total price
            totalPrice = totalPrice + extentOrder.ExtentTotalPrice
        Next

        '' Show extent total price
        txtTotalPrice.Text = Format(totalPrice, clsUtilData.StringFormat_Price)
    End Sub

#End Region

    '--------------------------------------------------------------------------------------------'
    '   Private Sub ControlEvent
    '-------------------------------------------------------------------------------------------- '
#Region "Control Event"

    Private Sub xcmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdCancel.Click

        ' The designer also gives this button DialogResult.Cancel, which closes a modal dialog
        ' anyway.
        _clickCancel = True
        Me.Close()

    End Sub

    Private Function CheckValidExtentProductFee() As Boolean
        For Each extentProduct As BuffetCalculateExtentProduct_Data In _buffetExtentList
            ' If this extent product doesn't have price in POS system then ask for product price
            If extentProduct.ExtentPricePerUnit = -1 Then
                ' The prompt text is the language text followed by a space and the product name.
                Dim insProductPrice As New frmInsertProductPrice(clsVariable, frmInsertProductPrice.DisplayInsertFor.ForProductPrice, POSLanguageFunction.GetLanguageText(46, 17, "กรุณาใส่ราคาต่อหน่วยของ") & " " & extentProduct.ExtentProductName, 0)

                '' Display insert product price
                insProductPrice.ShowDialog()

                ' A result of -1 means no price was entered; stop here so the dialog stays open,
                ' though entries already priced keep their new values.
                If insProductPrice.ProductPrice = -1 Then
                    Return False
                Else
                    ' Set price per unit in product operation
                    extentProduct.ExtentPricePerUnit = insProductPrice.ProductPrice

                    ' Calculate total price
                    extentProduct.ExtentTotalPrice = extentProduct.ExtentTotalAmount * extentProduct.ExtentPricePerUnit

                    ' Loop for setup another order product's price if user found that as same product
                    For Each orderProduct As BuffetCalculateExtentProduct_Data In _buffetExtentList
                        ' Give the entered price to every other entry of the same product that is
                        ' still unpriced, so the outer loop skips them and each product is asked
                        ' for only once.
                        If extentProduct.ExtentProductID = orderProduct.ExtentProductID And orderProduct.ExtentPricePerUnit = -1 Then
                            orderProduct.ExtentPricePerUnit = insProductPrice.ProductPrice
                            orderProduct.ExtentTotalPrice = orderProduct.ExtentTotalAmount * orderProduct.ExtentPricePerUnit
                        End If
                    Next
                End If
            End If

            '' Refresh Buffet Extent Product List to show value
            RefreshBuffetExtentList()
        Next

        ' Reached only when every entry that had -1 as its unit price has been given one.
        Return True

    End Function

    Private Sub xcmdSubmitBuffetExtentOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdSubmitBuffetExtentOrder.Click

        '' Check valid extent product 
        If CheckValidExtentProductFee() = False Then
            ' The dialog stays open and ClickCancel keeps the True set on load.
            Exit Sub
        End If

        ' Only a passed price check clears the cancel flag.
        _clickCancel = False
        Me.Close()

    End Sub

    Private Sub frmAddBuffetExtentProduct_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Default to cancelled, so closing the window any way other than a successful OK reports
        ' ClickCancel as True.
        _clickCancel = True

        '' Initial Transaction detail
        InitialBuffetExtentProductFeeDetail()

    End Sub

#End Region

    '--------------------------------------------------------------------------------------------'
    '   Private Sub SetControlPropertyInForm
    '-------------------------------------------------------------------------------------------- '
#Region "Set Control Property In Form"

    Private Sub SetControlPropertyInForm()
        ''''''''''''''''''''''''''''''''''''''''''''''''''''
        ''''''''' Set Text Language In Control '''''''''''''
        ''''''''''''''''''''''''''''''''''''''''''''''''''''

        SetTextInControl()


        ''''''''''''''''''''''''''''''''''''''''''''''''''''
        ''''''''' Set Font Language In Control ''''''''''''
        ''''''''''''''''''''''''''''''''''''''''''''''''''''

        SetFontInControl()


    End Sub

#Region "SetFontInControl"

    Private Sub SetFontInControl()

    End Sub

#End Region

#Region "SetTextInControl"

    Private Sub SetTextInControl()

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ''''' For set text language in control in this form '''''''''''
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        '' lbHeader
        lbHeader.Text = POSLanguageFunction.GetLanguageText(46, 1, "คำนวณค่านั่งเกินเวลา")

        '' For XPTable
        txtColBuffetName.Text = POSLanguageFunction.GetLanguageText(46, 2, "รายการ")
        txtColExtentName.Text = POSLanguageFunction.GetLanguageText(46, 3, "ค่านั่งเกินเวลา")
        txtColExtentAmount.Text = POSLanguageFunction.GetLanguageText(46, 4, "จำนวน")
        txtColExtentPricePerUnit.Text = POSLanguageFunction.GetLanguageText(46, 5, "ราคา/ หน่วย")
        txtColExtentTotalPrice.Text = POSLanguageFunction.GetLanguageText(46, 6, "ราคารวม")

        '' for lbTransactionName
        If clsUtilData.POSCurrentInterface = ShopType.ForTable Then
            lblTransactionName.Text = POSLanguageFunction.GetLanguageText(46, 7, "ชื่อโต๊ะ")
        Else
            lblTransactionName.Text = POSLanguageFunction.GetLanguageText(46, 8, "ชื่อลูกค้า")
        End If

        '' For lblBeginTime
        lblBeginTime.Text = POSLanguageFunction.GetLanguageText(46, 9, "เวลาเริ่มต้น")

        '' For lblEndTime
        lblEndTime.Text = POSLanguageFunction.GetLanguageText(46, 10, "เวลาสิ้นสุด")

        '' For lblBuffetTime
        lblBuffetTime.Text = POSLanguageFunction.GetLanguageText(46, 11, "Buffet Time")

        '' For lblDiffTime
        lblDiffTime.Text = POSLanguageFunction.GetLanguageText(46, 12, "เวลาที่เกิน")

        '' For lblTotalPrice
        lblTotalPrice.Text = POSLanguageFunction.GetLanguageText(46, 13, "ราคารวม")

        '' xcmdSubmitBuffetExtentOrder
        xcmdSubmitBuffetExtentOrder.Text = POSLanguageFunction.GetLanguageText(46, 14, "OK")

        '' xcmdCancel
        xcmdCancel.Text = POSLanguageFunction.GetLanguageText(46, 15, "Cancel")

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        ''''' For set text language in another control ''''''''''''''''
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''

        'Set Multipic Form Text
        Me.Text = POSLanguageFunction.GetLanguageText(46, 16, "คำนวณค่านั่งเกินเวลา")

    End Sub

#End Region

#End Region

End Class
