' Lets staff apply a bill-wide extra discount to one transaction, either as a percentage, as a
' fixed amount, or as separate discounts on individual product lines, and shows the result line by
' line in an XPTable grid with subtotal, tax and grand-total rows below. On load,
' LoadCurrentOtherDiscount works out the mode from the transaction's discount detail, and
' DisplayOrderDetailAndDiscountInListview rebuilds both oDiscountOrderList and the product rows.
' CalculateOtherDiscountAndUpdateSummaryInTableListview then strips and re-appends every summary
' row, which it finds by the negative ORDERID_ constants kept in the order-id column. The mode
' buttons undo the previous mode's discount before switching, and the add button or the Enter key
' writes a validated value into _transDetail and recalculates. A per-line edit opens
' frmEachProductOtherDiscount on the same oDiscountOrderList, so its changes come back through the
' shared entries.
Imports POSMySQL
Imports FrontUtil
Imports pRoMiSeUtil
Imports POSTypeClass
Imports POSDBSQLFront
Imports POSAuthorizeAndMessageModule
Imports clsAdjustFormAndControl
Imports POSTypeLanguageModule

''' <summary>
''' Works on the caller's Data_TransactionDetail in place, so the caller reads the edited state back
''' through TransactionDetail after the dialog closes.
''' </summary>
Friend Class frmOtherDiscount

  ''' <summary>
  ''' Starts False in the constructor and is set True by a clear, by applying a percent or amount
  ''' discount, and by finishing a per-line edit.
  ''' </summary>
  Dim _changeInDiscount As Boolean
  ''' <summary>
  ''' Set to 1 only by cmdClearDiscount_Click; applying a percent, amount or per-line discount puts
  ''' it back to 0, so it reflects the last action taken.
  ''' </summary>
  Dim _isClearDiscount As Integer '0 = false, 1 = true
  ''' <summary>
  ''' Staff ID handed in by the caller and stored as given.
  ''' </summary>
  Dim _discountStaffID As Integer '1 = admin etc. = staffID
  ''' <summary>
  ''' The transaction being edited; every recalculation and every displayed figure reads from or
  ''' writes to this one object.
  ''' </summary>
  Dim _transDetail As Data_TransactionDetail

  ''' <summary>
  ''' Supplies the DB utility and connection passed to the DB helpers, plus the context for the
  ''' discount helpers.
  ''' </summary>
  Dim clsVariable As ClassGlobalVariable

  ''' <summary>
  ''' Design-time size before AdjustSizeByScreenResolution scales it to the current screen.
  ''' </summary>
  Private Const FORM_WIDTH = 1000
  Private Const FORM_HEIGHT = 687

  ''' <summary>
  ''' Cell indexes within each grid row; they follow the order in which InsertDataIntoTableListview
  ''' adds cells, with an empty cell at index 0, so changing one means changing that method too.
  ''' </summary>
  Private Const POSITION_PRODUCTNAME As Integer = 1
  Private Const POSITION_AMOUNT As Integer = 2
  Private Const POSITION_TOTALPRICE As Integer = 3
  Private Const POSITION_DISCOUNTPRICE As Integer = 4
  Private Const POSITION_EACHPRODUCTDISCOUNTPRICE As Integer = 5
  ''' <summary>
  ''' Cell 6 holds the Edit label; CellButtonClicked reacts to column 6, and
  ''' SetEditTableListViewForEachProductDiscount toggles its Editable flag.
  ''' </summary>
  Private Const POSITION_EDITEACHPRODUCTDISCOUNT As Integer = 6
  Private Const POSITION_OTHERDISCOUNTPRICE As Integer = 7
  Private Const POSITION_SALEPRICE As Integer = 8
  Private Const POSITION_MINIMUMPRICE As Integer = 9
  Private Const POSITION_ORDERDETAILID As Integer = 10
  ''' <summary>
  ''' Holds "1" when the line's per-product discount is a percentage and "0" otherwise, including
  ''' lines with no per-product discount.
  ''' </summary>
  Private Const POSITION_DISCOUNTPERCENTORAMOUNT As Integer = 11
  ''' <summary>
  ''' Holds "1" when the line may be discounted; summary rows are written with "0", so they are
  ''' never made editable.
  ''' </summary>
  Private Const POSITION_DISCOUNTALLOW As Integer = 12
  Private Const POSITION_VOUCHERDISCOUNT As Integer = 13

  ''' <summary>
  ''' Decides which text box is enabled, what a mode switch must undo, and whether the per-product
  ''' DB table is loaded.
  ''' </summary>
  Private oDiscountMode As OtherDiscountMode
  ''' <summary>
  ''' One entry per order in _transDetail.OrderList, cancelled lines included;
  ''' CalculateEachProductOtherDiscount finds entries by OrderID and passes the whole list to the
  ''' per-line dialog.
  ''' </summary>
  Private oDiscountOrderList As List(Of OtherDiscountOrder_Data)
  ''' <summary>
  ''' Text box the on-screen keypad writes into; it is reassigned whenever either discount box gets
  ''' focus.
  ''' </summary>
  Private txtTarget As TextBox

  ''' <summary>
  ''' Sentinel values placed in the order-id cell of non-product rows; Select Case compares the cell
  ''' text with them numerically, so "-101" matches ORDERID_FORSUMMARY.
  ''' </summary>
  Private Const ORDERID_FORVOUCHERDISCOUNT As Integer = -98
  Private Const ORDERID_FORBLANKLINE As Integer = -99
  Private Const ORDERID_FOROTHERAMOUNTDISCOUNT As Integer = -100
  Private Const ORDERID_FORSUMMARY As Integer = -101
  Private Const ORDERID_FORSUBTOTAL As Integer = -102

  ''' <summary>
  ''' Gradient pairs for the three mode buttons: the Normal pair marks a button as unselected and
  ''' the Select pair marks the current mode.
  ''' </summary>
  Private buttonColor_NormalA As Color
  Private buttonColor_NormalB As Color
  Private buttonColor_SelectA As Color
  Private buttonColor_SelectB As Color
  ''' <summary>
  ''' Returns the same object passed to the constructor, carrying whatever changes were made on this
  ''' form.
  ''' </summary>
  Public ReadOnly Property TransactionDetail As Data_TransactionDetail
    Get
      Return _transDetail
    End Get
  End Property
  ''' <summary>
  ''' InitializeComponent has to run first so the controls exist before resizing and before
  ''' SetTextInControl sets their captions; no order data is read until Load.
  ''' </summary>
  Public Sub New(ByVal clsGlobalVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, ByVal discountStaffID As Integer)

    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    'Initial Control
    Me.BackColor = Color.Lavender
    clsVariable = clsGlobalVariable

    'Adjust Windows Form
    Me.Size = AdjustForm.AdjustSizeByScreenResolution(New Size(FORM_WIDTH, FORM_HEIGHT))

    'Adjust Control in Form
    AdjustForm.AdjustControlByScreenResolution(Me)

    'Add any initialization after the InitializeComponent() call.
    _transDetail = transDetail
    ' The flags start cleared, so a form closed without any action reports no change.
    _discountStaffID = discountStaffID
    _changeInDiscount = False
    _isClearDiscount = 0
    SetTextInControl()

  End Sub

  Private Sub frmOtherDiscount_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing


  End Sub

  ''' <summary>
  ''' Order matters here: button colours first, then the current discount and grid, then the amount
  ''' length limit, which needs the grand total just computed.
  ''' </summary>
  Private Sub frmOtherDiscount_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    ' Until a discount box receives focus, keypad presses go to the percent box.
    txtTarget = txtOtherPercentDiscount

    InitialButtonColor()
    ' Has to follow InitialButtonColor, because it paints the current mode's button with the
    ' Select colours, and resetting all three buttons afterwards would wipe that highlight.
    LoadCurrentOtherDiscount()

    ' For every main-system setting except one, the amount box may hold no more characters than
    ' the formatted grand total; if the total formats as "1234.50", the limit is 7 characters.
    If clsUtilData.POSMainSystemCompany <> MainSystemForCompany.Support_Caldevio Then
      Dim grandTotalText As String = Format(_transDetail.TransactionSummary.fGrandTotalPrice, clsUtilData.StringFormat_Price)
      txtOtherAmountDiscount.MaxLength = Len(grandTotalText)
    End If

  End Sub

  ''' <summary>
  ''' Reads four colours through ColorFromRegistry, each with a default string, then paints all
  ''' three mode buttons as unselected.
  ''' </summary>
  Private Sub InitialButtonColor()
    buttonColor_NormalA = ColorFromRegistry("250:250:248")
    buttonColor_NormalB = ColorFromRegistry("240:240:234")
    buttonColor_SelectA = ColorFromRegistry("192:192:255")
    buttonColor_SelectB = ColorFromRegistry("128:128:255")

    SetColorInXPButton(cmdOtherPercentDiscount, True)
    SetColorInXPButton(cmdOtherAmountDiscount, True)
    SetColorInXPButton(cmdEachProductOtherDiscount, True)
  End Sub

  ''' <summary>
  ''' normalColor True applies the unselected pair and False applies the selected pair; only
  ''' ButtonColorA and ButtonColorB change.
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
  ''' Empties both discount boxes; every mode switch and clear calls this so a stale number is not
  ''' applied under a new mode.
  ''' </summary>
  Private Sub ClearOtherPercentAndAmountTextBox()
    txtOtherAmountDiscount.Text = ""
    txtOtherPercentDiscount.Text = ""
  End Sub

  ''' <summary>
  ''' Works out the starting mode in priority order (percent, then amount, then per-product, then
  ''' none), so a transaction carrying both a percent and an amount value opens in percent mode;
  ''' then it enables the matching controls and builds the grid.
  ''' </summary>
  Private Sub LoadCurrentOtherDiscount()

    ClearOtherPercentAndAmountTextBox()

    ' Shows the stored percentage in the enabled percent box; the add button applies it and the
    ' per-line column button stays off.
    If _transDetail.TransactionDiscountDetail.OtherPercentDiscount > 0 Then
      oDiscountMode = OtherDiscountMode.OtherPercent
      txtOtherPercentDiscount.Text = Format(_transDetail.TransactionDiscountDetail.OtherPercentDiscount, clsUtilData.StringFormat_Percent)
      txtOtherPercentDiscount.Enabled = True
      txtOtherAmountDiscount.Enabled = False
      cmdAddOtherDiscount.Enabled = True
      cmdColEachProductDiscount.Enabled = False
      SetColorInXPButton(cmdOtherPercentDiscount, False)
    ElseIf _transDetail.TransactionDiscountDetail.OtherAmountDiscount > 0 Then
      oDiscountMode = OtherDiscountMode.OtherAmount
      txtOtherAmountDiscount.Text = Format(_transDetail.TransactionDiscountDetail.OtherAmountDiscount, clsUtilData.StringFormat_Amount)
      txtOtherAmountDiscount.Enabled = True
      txtOtherPercentDiscount.Enabled = False
      cmdAddOtherDiscount.Enabled = True
      cmdColEachProductDiscount.Enabled = False
      SetColorInXPButton(cmdOtherAmountDiscount, False)
    ElseIf _transDetail.TransactionDiscountDetail.HasEachProductDiscount Then
      oDiscountMode = OtherDiscountMode.OtherEachProduct
      txtOtherPercentDiscount.Enabled = False
      txtOtherAmountDiscount.Enabled = False
      cmdAddOtherDiscount.Enabled = False
      cmdColEachProductDiscount.Enabled = True
      SetColorInXPButton(cmdEachProductOtherDiscount, False)
    Else
      oDiscountMode = OtherDiscountMode.NoDiscount
      txtOtherPercentDiscount.Enabled = False
      txtOtherAmountDiscount.Enabled = False
      cmdAddOtherDiscount.Enabled = False
      cmdColEachProductDiscount.Enabled = False
    End If

    'Load oDiscountOrderList
    oDiscountOrderList = New List(Of OtherDiscountOrder_Data)

    DisplayOrderDetailAndDiscountInListview()

    ' Runs after the rows exist, because it walks the rows already in the grid and makes their
    ' Edit cells editable.
    If oDiscountMode = OtherDiscountMode.OtherEachProduct Then
      SetEditTableListViewForEachProductDiscount()
    End If

  End Sub

  ''' <summary>
  ''' Rebuilds all grid data in three passes: fill oDiscountOrderList from the raw per-order table,
  ''' fold product-set child figures into their parent rows when configured, then write one grid row
  ''' per non-cancelled order before adding the summary rows.
  ''' </summary>
  Private Sub DisplayOrderDetailAndDiscountInListview()

    ' Per-order DataTable keyed by OrderID, with one column per discount kind plus CalculatePrice,
    ' FoodTotalPrice, FoodMinimumPrice and DiscountAllow.
    Dim dTableOrderDetail As DataTable = GetAndSetOrderDetailForDisplayOrderDetail(clsVariable, _transDetail, "")
    Dim dTableOtherDiscountDetail As DataTable
    ' The per-product detail table is read from the DB only in per-product mode; in any other mode
    ' an empty table makes the Rows.Count checks below skip the lookups.
    If oDiscountMode = OtherDiscountMode.OtherEachProduct Then
      dTableOtherDiscountDetail = GetEachOtherDiscountDetail(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TransactionID, _transDetail.ComputerID)
    Else
      dTableOtherDiscountDetail = New DataTable
    End If

    ' Recalculates the summary before anything reads it, because the summary rows added at the end
    ' take their figures from TransactionSummary.
    _transDetail.TransactionSummary = CalculateAndDisplayTransactionSummaryForTransaction(clsVariable, _transDetail, False)

    'Add data to oDiscountOrderList
    oDiscountOrderList.Clear()

    Dim isEditThisOrderDetail As Boolean
    Dim i As Integer

    Dim dDataDetailRow() As DataRow
    Dim dOrderPromotionRow() As DataRow
    Dim dProductSetRow() As DataRow
    Dim dPriceInOrderPromotion As Decimal
    Dim dTotalPriceInOrderDetail As Decimal
    Dim dEachProductDiscountPrice As Decimal
    Dim dOtherDiscountPrice As Decimal
    Dim dSalePrice As Decimal
    Dim dMinimumPrice As Decimal
    Dim discountAllow As Integer
    Dim sEachOtherPercentOrAmount As String
    Dim isEachOtherPercent As Integer
    Dim eachOtherDiscountValue As Decimal

    ' First pass: builds the list from the table before any parent aggregation, so each entry
    ' holds that order's own figures, and cancelled orders are included.
    For Each tOrderDetail As Data_OrderDetail In _transDetail.OrderList

      'Get Others Discount Price from dTableOrderDetail
      dProductSetRow = dTableOrderDetail.Select("OrderID = " & tOrderDetail.iOrderID)

      ' An order missing from the table gets defaults: no discounts, the full price as sale price,
      ' no minimum, and discounting allowed.
      If dProductSetRow.Length = 0 Then
        dEachProductDiscountPrice = 0
        dPriceInOrderPromotion = 0
        dOtherDiscountPrice = 0
        dTotalPriceInOrderDetail = tOrderDetail.fTotalPrice
        dSalePrice = tOrderDetail.fTotalPrice
        dMinimumPrice = 0
        discountAllow = 1
        sEachOtherPercentOrAmount = ""
        eachOtherDiscountValue = 0
      Else
        ' The per-product discount and the bill-percent discount on the line are treated as one
        ' "other" figure.
        dEachProductDiscountPrice = CDec(dProductSetRow(0).Item("EachProductOtherDiscount") + dProductSetRow(0).Item("OtherPercentDiscount"))
        ' -1 marks "no per-product setting"; 1 and 0 below mean a percentage or an amount.
        isEachOtherPercent = -1
        eachOtherDiscountValue = 0
        If oDiscountMode = OtherDiscountMode.OtherEachProduct AndAlso dTableOtherDiscountDetail.Rows.Count > 0 Then
          dDataDetailRow = dTableOtherDiscountDetail.Select("OrderDetailID = " & tOrderDetail.iOrderID)
          ' A positive percent column wins; otherwise the amount column is used, so percent 10
          ' gives (1, 10) and percent 0 with amount 25 gives (0, 25); a missing row or a DBNull
          ' percent leaves (-1, 0).
          If dDataDetailRow.Length <> 0 AndAlso Not IsDBNull(dDataDetailRow(0).Item("EachProductDiscountPercent")) Then
            If dDataDetailRow(0).Item("EachProductDiscountPercent") > 0 Then
              isEachOtherPercent = 1
              eachOtherDiscountValue = dDataDetailRow(0).Item("EachProductDiscountPercent")
            Else
              isEachOtherPercent = 0
              eachOtherDiscountValue = dDataDetailRow(0).Item("EachProductOtherDiscount")
            End If
          End If
        End If
        dTotalPriceInOrderDetail = CDec(dProductSetRow(0).Item("FoodTotalPrice"))
        dSalePrice = CDec(dProductSetRow(0).Item("CalculatePrice"))
        ' In the list, voucher discount is counted together with the other promotion discounts;
        ' the grid pass below shows it separately instead.
        dPriceInOrderPromotion = CDec(dProductSetRow(0).Item("PricePromotionDiscount") + dProductSetRow(0).Item("MemberDiscount") + dProductSetRow(0).Item("StaffDiscount") + _
                                 dProductSetRow(0).Item("CouponDiscount") + dProductSetRow(0).Item("VoucherDiscount"))
        discountAllow = CInt(dProductSetRow(0).Item("DiscountAllow"))
        dMinimumPrice = CDec(dProductSetRow(0).Item("FoodMinimumPrice"))
      End If


      'Add data to oDiscountOrderList
      oDiscountOrderList.Add(OtherDiscountOrder_Data.InsertNewOtherDiscountData(tOrderDetail.iOrderID, tOrderDetail.szProductName, dTotalPriceInOrderDetail, dPriceInOrderPromotion, dEachProductDiscountPrice, dSalePrice, dMinimumPrice, tOrderDetail.iProductSetType, tOrderDetail.bIsProductInSetWithPrice, discountAllow, eachOtherDiscountValue, isEachOtherPercent, tOrderDetail.iOrderLinkID))

    Next

    ' When set prices are shown on the parent line, the discount and CalculatePrice columns of
    ' non-comment children are added into parent rows of types 1, 6 and 7, and the rows of types
    ' -6 and -1 are then zeroed; FoodTotalPrice and FoodMinimumPrice are left alone.
    If clsUtilData.POSDisplayPriceAtProductSetParent = True Then

      For Each tOrderDetail As Data_OrderDetail In _transDetail.OrderList
        Select Case tOrderDetail.iProductSetType
          Case 1, 6, 7

            Dim szCheckInString As String = ""
            For Each tOrderDetailChild As Data_OrderDetail In _transDetail.OrderList
              If tOrderDetailChild.iOrderLinkID = tOrderDetail.iOrderID And Not tOrderDetailChild.bIsComment Then
                szCheckInString = szCheckInString & tOrderDetailChild.iOrderID & ", "
              End If
            Next

            ' A parent with no non-comment children is left as it is.
            If Not szCheckInString = "" Then
              'Get Others Discount Price from dTableOrderDetail
              dProductSetRow = dTableOrderDetail.Select("OrderID = " & tOrderDetail.iOrderID)
              If dProductSetRow.Length <> 0 Then
                szCheckInString = Mid(szCheckInString, 1, Len(szCheckInString) - 2)

                dOrderPromotionRow = dTableOrderDetail.Select("OrderID IN (" & szCheckInString & ") ")

                For i = 0 To dOrderPromotionRow.Length - 1
                  ' Example: parent CalculatePrice 100 with children at 20 and 30 becomes 150;
                  ' only the DataTable rows change, and the list built above keeps the separate
                  ' values.
                  dProductSetRow(0).Item("PricePromotionDiscount") += dOrderPromotionRow(i).Item("PricePromotionDiscount")
                  dProductSetRow(0).Item("EachProductOtherDiscount") += dOrderPromotionRow(i).Item("EachProductOtherDiscount")
                  dProductSetRow(0).Item("OtherPercentDiscount") += dOrderPromotionRow(i).Item("OtherPercentDiscount")
                  dProductSetRow(0).Item("MemberDiscount") += dOrderPromotionRow(i).Item("MemberDiscount")
                  dProductSetRow(0).Item("StaffDiscount") += dOrderPromotionRow(i).Item("StaffDiscount")
                  dProductSetRow(0).Item("CouponDiscount") += dOrderPromotionRow(i).Item("CouponDiscount")
                  dProductSetRow(0).Item("CalculatePrice") += dOrderPromotionRow(i).Item("CalculatePrice")
                  dProductSetRow(0).Item("VoucherDiscount") += dOrderPromotionRow(i).Item("VoucherDiscount")
                Next
              End If
            End If
        End Select
      Next

      ' Has to run after the aggregation loop, otherwise the child values would be zeroed before
      ' being added into the parent.
      For Each tOrderDetail As Data_OrderDetail In _transDetail.OrderList
        Select Case tOrderDetail.iProductSetType
          Case -6, -1
            dProductSetRow = dTableOrderDetail.Select("OrderID = " & tOrderDetail.iOrderID)

            If dProductSetRow.Length <> 0 Then
              dProductSetRow(0).Item("PricePromotionDiscount") = 0
              dProductSetRow(0).Item("EachProductOtherDiscount") = 0
              dProductSetRow(0).Item("OtherPercentDiscount") = 0
              dProductSetRow(0).Item("MemberDiscount") = 0
              dProductSetRow(0).Item("StaffDiscount") = 0
              dProductSetRow(0).Item("CouponDiscount") = 0
              dProductSetRow(0).Item("CalculatePrice") = 0
              dProductSetRow(0).Item("VoucherDiscount") = 0
            End If

        End Select
      Next
    End If


    'Clear (Assume it is when Begin)
    dOtherDiscountPrice = 0
    ' Removes every row, summary rows included, so the grid is rebuilt from scratch.
    xptDisplayOrderDetail.TableModel.Rows.Clear()

    For Each tOrderDetail As Data_OrderDetail In _transDetail.OrderList

      ' Lines in either cancel status get no grid row, but the subtotal loop skips them
      ' separately.
      Select Case tOrderDetail.iOrderStatus
        Case clsFrontEnum.OrderDetailStatus.OrderCancelMaster, clsFrontEnum.OrderDetailStatus.OrderCancelChild
          isEditThisOrderDetail = False
        Case Else
          isEditThisOrderDetail = True
      End Select

      If isEditThisOrderDetail Then

        ' With Cal_ByAmount the line price is quantity times unit retail price (3 x 40 = 120);
        ' otherwise the stored total price is used.
        Select Case _transDetail.TransactionDiscountDetail.CalculateDiscountFrom
          Case CalculateDiscountProductBy.Cal_ByAmount
            dTotalPriceInOrderDetail = tOrderDetail.fAmount * tOrderDetail.fRetailPricePerUnit
          Case Else
            dTotalPriceInOrderDetail = tOrderDetail.fTotalPrice
        End Select

        'Get Others Discount Price from dTableOrderDetail
        dProductSetRow = dTableOrderDetail.Select("OrderID = " & tOrderDetail.iOrderID)

        ' Same defaults as the first pass; dOtherDiscountPrice is reset here so a voucher figure
        ' from a previous line is not carried over.
        If dProductSetRow.Length = 0 Then
          dEachProductDiscountPrice = 0
          dPriceInOrderPromotion = 0
          dOtherDiscountPrice = 0
          dSalePrice = dTotalPriceInOrderDetail
          dMinimumPrice = 0
          discountAllow = 1
          sEachOtherPercentOrAmount = ""
        Else
          dEachProductDiscountPrice = CDec(dProductSetRow(0).Item("EachProductOtherDiscount") + dProductSetRow(0).Item("OtherPercentDiscount"))
          sEachOtherPercentOrAmount = ""
          isEachOtherPercent = -1
          If oDiscountMode = OtherDiscountMode.OtherEachProduct AndAlso dTableOtherDiscountDetail.Rows.Count > 0 Then
            dDataDetailRow = dTableOtherDiscountDetail.Select("OrderDetailID = " & tOrderDetail.iOrderID)
            If dDataDetailRow.Length <> 0 AndAlso Not IsDBNull(dDataDetailRow(0).Item("EachProductDiscountPercent")) Then
              If dDataDetailRow(0).Item("EachProductDiscountPercent") > 0 Then
                isEachOtherPercent = 1
                ' A percentage is shown with a trailing "%"; an amount is shown as the combined
                ' per-product and percent price.
                sEachOtherPercentOrAmount = Format(dDataDetailRow(0).Item("EachProductDiscountPercent"), clsUtilData.StringFormat_Percent) & "%"
              Else
                isEachOtherPercent = 0
                sEachOtherPercentOrAmount = Format(dEachProductDiscountPrice, clsUtilData.StringFormat_Amount)
              End If
            End If
          End If
          ' The voucher is added back into the displayed sale price and shown in its own column,
          ' so the order-discount column below leaves it out.
          dSalePrice = CDec(dProductSetRow(0).Item("CalculatePrice") + dProductSetRow(0).Item("VoucherDiscount"))
          dPriceInOrderPromotion = CDec(dProductSetRow(0).Item("PricePromotionDiscount") + dProductSetRow(0).Item("MemberDiscount") + dProductSetRow(0).Item("StaffDiscount") + _
                                   dProductSetRow(0).Item("CouponDiscount"))
          dOtherDiscountPrice = CDec(dProductSetRow(0).Item("VoucherDiscount"))
          discountAllow = CInt(dProductSetRow(0).Item("DiscountAllow"))
          ' When set prices are shown at the parent, -6 children become non-discountable with no
          ' per-product text, so they appear red and have no Edit label.
          If clsUtilData.POSDisplayPriceAtProductSetParent And tOrderDetail.iProductSetType = -6 Then
            discountAllow = 0
            isEachOtherPercent = -1
            sEachOtherPercentOrAmount = ""
          End If
          dMinimumPrice = CDec(dProductSetRow(0).Item("FoodMinimumPrice"))
        End If


        ' The combined other-discount price goes to column 7 and the voucher amount to column 13;
        ' summary rows are added afterwards by the call below.
        InsertDataIntoTableListview(GetDisplayProductNameFromData_OrderDetail(clsVariable, tOrderDetail), _
                                    Format(tOrderDetail.fAmount, clsUtilData.StringFormat_Amount), _
                                    Format(dTotalPriceInOrderDetail, clsUtilData.StringFormat_Price), _
                                    Format(dPriceInOrderPromotion, clsUtilData.StringFormat_Price), _
                                    sEachOtherPercentOrAmount, _
                                    isEachOtherPercent, _
                                    Format(dEachProductDiscountPrice, clsUtilData.StringFormat_Price), _
                                    Format(dSalePrice, clsUtilData.StringFormat_Price), _
                                    Format(dMinimumPrice, clsUtilData.StringFormat_Price), _
                                    CStr(tOrderDetail.iOrderID), _
                                    CStr(discountAllow), _
                                    Format(dOtherDiscountPrice, clsUtilData.StringFormat_Price), _
                                    tOrderDetail.iOrderStatus)

      End If

    Next

    'Display Summary
    CalculateOtherDiscountAndUpdateSummaryInTableListview(False)

  End Sub

  ''' <summary>
  ''' Adds one row of 14 cells in POSITION_ order, then chooses colour and editability: subtotal
  ''' rows blue, summary rows black, non-discountable rows red, kitchen-status lines blue, and all
  ''' other lines black with an Edit label.
  ''' </summary>
  Private Sub InsertDataIntoTableListview(ByVal productName As String, _
                                          ByVal amount As String, _
                                          ByVal totalPrice As String, _
                                          ByVal orderDiscount As String, _
                                          ByVal eachProductDiscount As String, _
                                          ByVal isEachProductPercent As Integer, _
                                          ByVal otherDiscount As String, _
                                          ByVal salePrice As String, _
                                          ByVal minimumPrice As String, _
                                          ByVal orderID As String, _
                                          ByVal discountAllow As String, _
                                          ByVal voucherDiscount As String, _
                                          ByVal orderStatus As Integer)

    Dim rNewRow As XPTable.Models.Row
    Dim isEditRow As Boolean

    rNewRow = New XPTable.Models.Row

    rNewRow.Cells.Add(New XPTable.Models.Cell(""))
    rNewRow.Cells.Add(New XPTable.Models.Cell(productName))
    rNewRow.Cells.Add(New XPTable.Models.Cell(amount))
    rNewRow.Cells.Add(New XPTable.Models.Cell(totalPrice))
    rNewRow.Cells.Add(New XPTable.Models.Cell(orderDiscount))
    rNewRow.Cells.Add(New XPTable.Models.Cell(eachProductDiscount))
    rNewRow.Cells.Add(New XPTable.Models.Cell(""))
    rNewRow.Cells.Add(New XPTable.Models.Cell(otherDiscount))
    rNewRow.Cells.Add(New XPTable.Models.Cell(salePrice))
    rNewRow.Cells.Add(New XPTable.Models.Cell(minimumPrice))
    rNewRow.Cells.Add(New XPTable.Models.Cell(orderID))
    ' Any value other than 1, including the -1 used for "no setting", is stored as "0".
    If isEachProductPercent = 1 Then
      rNewRow.Cells.Add(New XPTable.Models.Cell("1"))
    Else
      rNewRow.Cells.Add(New XPTable.Models.Cell("0"))
    End If
    rNewRow.Cells.Add(New XPTable.Models.Cell(discountAllow))
    rNewRow.Cells.Add(New XPTable.Models.Cell(voucherDiscount))

    ' The order ID arrives as text, so the sentinels are compared in text form; blank, voucher and
    ' other-amount rows are passed with discountAllow "0" and so fall into the red, non-editable
    ' branch.
    If orderID = CStr(ORDERID_FORSUBTOTAL) Then
      rNewRow.ForeColor = Color.Blue
      isEditRow = False
    ElseIf orderID = CStr(ORDERID_FORSUMMARY) Then
      rNewRow.ForeColor = Color.Black
      isEditRow = False
    ElseIf discountAllow = 0 Then
      rNewRow.ForeColor = Color.Red
      isEditRow = False
    Else
      Select Case orderStatus
        ' Lines already sent to or being served by the kitchen keep their data but cannot be
        ' edited here.
        Case clsFrontEnum.OrderDetailStatus.SentWorkingByKitchen, clsFrontEnum.OrderDetailStatus.ConfirmReadyToKitchen, clsFrontEnum.OrderDetailStatus.KitchenServing
          rNewRow.ForeColor = Color.Blue
          isEditRow = False
        Case Else
          rNewRow.ForeColor = Color.Black
          isEditRow = True
      End Select
    End If

    ' This only sets the label and Enabled; whether the cell can be clicked for editing is set
    ' separately by SetEditTableListViewForEachProductDiscount.
    If isEditRow Then
      rNewRow.Cells(6).Enabled = True
      rNewRow.Cells(6).Text = GetLanguageText(grpManageOrder, 28, "Edit")
    Else
      rNewRow.Cells(6).Enabled = False
      rNewRow.Cells(6).Text = ""
    End If

    xptDisplayOrderDetail.TableModel.Rows.Add(rNewRow)

  End Sub

  ''' <summary>
  ''' Each caption comes from GetLanguageText using the grpManageOrder group and a text ID, with the
  ''' given string as fallback; keypad captions are fixed.
  ''' </summary>
  Private Sub SetTextInControl()

    txtColProductName.Text = GetLanguageText(grpManageOrder, 1, "รายการ")
    txtColProductAmount.Text = GetLanguageText(grpManageOrder, 2, "จำนวน")
    txtColTotalPrice.Text = GetLanguageText(grpManageOrder, 3, "ราคารวม")
    txtColCurrentDiscount.Text = GetLanguageText(grpManageOrder, 4, "ส่วนลดต่างๆ")
    txtColEachProductDiscount.Text = GetLanguageText(grpManageOrder, 5, "ส่วนลดตัว ๆ")
    cmdColEachProductDiscount.Text = ""
    txtColOtherDiscount.Text = GetLanguageText(grpManageOrder, 6, "ส่วนลดพิเศษ")
    txtColSalePrice.Text = GetLanguageText(grpManageOrder, 7, "ราคาขายจริง")

    lblTotal.Text = GetLanguageText(grpManageOrder, 8, "ราคารวมทั้งหมด")
    lblOtherAmountBaht.Text = GetLanguageText(grpManageOrder, 9, "บาท")
    lblOtherPercent.Text = GetLanguageText(grpManageOrder, 10, "%")
    cmdCancel.Text = GetLanguageText(grpManageOrder, 11, "Close")
    cmdClearDiscount.Text = GetLanguageText(grpManageOrder, 12, "ล้างส่วนลดพิเศษ")
    cmdAddOtherDiscount.Text = GetLanguageText(grpManageOrder, 13, "คำนวณส่วนลดพิเศษ")
    cmdEachProductOtherDiscount.Text = GetLanguageText(grpManageOrder, 14, "เลือกลดสินค้าแต่ละรายการ")
    cmdOtherAmountDiscount.Text = GetLanguageText(grpManageOrder, 15, "ลดเป็นราคา")
    cmdOtherPercentDiscount.Text = GetLanguageText(grpManageOrder, 16, "ลดเป็น %")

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

    lblHeader.Text = GetLanguageText(grpManageOrder, 17, "ส่วนลดพิเศษ")
    lblDiscountNote.Text = GetLanguageText(grpManageOrder, 18, "สินค้าที่มีสีแดง คือ สินค้าที่ไม่อนุญาตให้ลดราคาได้")
    Me.Text = GetLanguageText(grpManageOrder, 19, "ส่วนลดพิเศษ")

  End Sub

  ''' <summary>
  ''' Needs permission; in per-product mode it first deletes the stored per-line discounts for this
  ''' transaction, then resets the UI to no-discount, clears the other-discount data and
  ''' recalculates before redrawing.
  ''' </summary>
  Private Sub cmdClearDiscount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClearDiscount.Click

    If Not CanUseThisDiscountFunction(clsVariable, _transDetail, False, ManageOrderOperation.CanClearOtherDiscount) Then Exit Sub

    If oDiscountMode = OtherDiscountMode.OtherEachProduct Then
      'Clear OtherEachDiscount Only
      DeleteOrderDetailPriceOtherDiscount(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TransactionID, _transDetail.ComputerID)
    End If

    ' Set before the redraw so the per-product table is not loaded again.
    oDiscountMode = OtherDiscountMode.NoDiscount
    ClearOtherPercentAndAmountTextBox()
    txtOtherAmountDiscount.Enabled = False
    txtOtherPercentDiscount.Enabled = False
    cmdAddOtherDiscount.Enabled = False

    Dim strError As String

    'Adjust to Clear Discount 
    Call ClearOtherDiscountData(clsVariable, _transDetail)
    'Call costomer Staff discount again
    strError = ""
    ' The grid is redrawn only after this recalculation, because the redraw reads the new
    ' TransactionSummary.
    Call CalculateDiscountForNormalTransaction(clsVariable, _transDetail, DiscountType.CompressAllDiscount, True, strError)

    DisplayOrderDetailAndDiscountInListview()

    _changeInDiscount = True
    _isClearDiscount = 1

  End Sub

  ''' <summary>
  ''' Applies the typed percent or amount: checks permission and order eligibility, validates the
  ''' number, stores it, recalculates and redraws; per-product and no-discount modes return at once.
  ''' </summary>
  Private Sub CheckValidDataAndInsertOtherPercentOrAmountDiscount()

    Dim dOtherDiscount As Decimal
    Dim sErrorMessage As String
    Dim txtControlOtherDiscount As TextBox

    If oDiscountMode = OtherDiscountMode.OtherEachProduct Or _
       oDiscountMode = OtherDiscountMode.NoDiscount Then
      Exit Sub
    End If

    If Not CanUseThisDiscountFunction(clsVariable, _transDetail, False, ManageOrderOperation.CanAddOtherPercentOrAmountDiscount) Then Exit Sub

    If Not CheckOrderCanUseDiscount(clsVariable, _transDetail, "", DiscountBy.OtherDiscount_Bill_Special, 0) Then Exit Sub

    If oDiscountMode = OtherDiscountMode.OtherAmount Then
      txtControlOtherDiscount = txtOtherAmountDiscount
    Else
      txtControlOtherDiscount = txtOtherPercentDiscount
    End If

    ' Empty or non-numeric text is rejected; the whole entry is selected so the next key press
    ' replaces it.
    If Not IsNumeric(txtControlOtherDiscount.Text) Then
      POSFrontAuthorizeAndMessage.MessageDialog(GetLanguageText(grpManageOrder, 22, "ส่วนลดต้องป้อนเป็นตัวเลขเท่านั้น"), GetLanguageText(grpManageOrder, 21, "Invlid Data"), MessageBoxIcon.Exclamation)
      txtControlOtherDiscount.SelectionStart = 0
      txtControlOtherDiscount.SelectionLength = Len(txtControlOtherDiscount.Text)
      txtControlOtherDiscount.Select()
      Exit Sub
    End If

    dOtherDiscount = CDec(txtControlOtherDiscount.Text)
    ' Zero is accepted, which applies a zero discount in the current mode.
    If dOtherDiscount < 0 Then
      POSFrontAuthorizeAndMessage.MessageDialog(GetLanguageText(grpManageOrder, 23, "ส่วนลดต้องเป็นต้วเลขจำนวนบวกเท่านั้น"), GetLanguageText(grpManageOrder, 21, "Invalid Data"), MessageBoxIcon.Exclamation)
      txtControlOtherDiscount.SelectionStart = 0
      txtControlOtherDiscount.SelectionLength = Len(txtControlOtherDiscount.Text)
      txtControlOtherDiscount.Select()
      Exit Sub
    End If

    ' The 100 limit applies only to percentages: 100 is accepted and 100.5 is rejected, while
    ' amounts have no upper check here.
    If oDiscountMode = OtherDiscountMode.OtherPercent And dOtherDiscount > 100 Then
      POSFrontAuthorizeAndMessage.MessageDialog(GetLanguageText(grpManageOrder, 24, "ส่วนลดเปอร์เซ็นต้องน้อยกว่าหรือเท่ากับ 100 %"), GetLanguageText(grpManageOrder, 21, "Invalid Data"), MessageBoxIcon.Exclamation)
      txtControlOtherDiscount.SelectionStart = 0
      txtControlOtherDiscount.SelectionLength = Len(txtControlOtherDiscount.Text)
      txtControlOtherDiscount.Select()
      Exit Sub
    End If

    ' Exactly one of the two values ends up non-zero, and per-product mode is switched off.
    Select Case oDiscountMode
      Case OtherDiscountMode.OtherAmount
        _transDetail.TransactionDiscountDetail.OtherAmountDiscount = dOtherDiscount
        _transDetail.TransactionDiscountDetail.OtherPercentDiscount = 0
      Case OtherDiscountMode.OtherPercent
        _transDetail.TransactionDiscountDetail.OtherAmountDiscount = 0
        _transDetail.TransactionDiscountDetail.OtherPercentDiscount = dOtherDiscount
    End Select
    _transDetail.TransactionDiscountDetail.HasEachProductDiscount = False

    sErrorMessage = ""
    CalculateDiscountForNormalTransaction(clsVariable, _transDetail, DiscountType.CompressAllDiscount, True, sErrorMessage)

    ' Redrawn after the recalculation so the rows and summary show the new figures.
    DisplayOrderDetailAndDiscountInListview()

    _changeInDiscount = True
    _isClearDiscount = 0

    'Call Again for adjust some text
    If oDiscountMode = OtherDiscountMode.OtherAmount And Not dOtherDiscount = _transDetail.TransactionDiscountDetail.OtherAmountDiscount Then
      txtControlOtherDiscount.Text = Format(_transDetail.TransactionDiscountDetail.OtherAmountDiscount, clsUtilData.StringFormat_Price)
    End If

  End Sub

  ''' <summary>
  ''' Switches to per-product mode after the same permission and eligibility checks as the add
  ''' button; it undoes a percent or amount discount first and makes the allowed Edit cells
  ''' editable, but applies nothing until a line is edited.
  ''' </summary>
  Private Sub cmdEachProductOtherDiscount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEachProductOtherDiscount.Click

    If Not CanUseThisDiscountFunction(clsVariable, _transDetail, False, ManageOrderOperation.CanAddOtherPercentOrAmountDiscount) Then Exit Sub

    If Not CheckOrderCanUseDiscount(clsVariable, _transDetail, "", DiscountBy.OtherDiscount_Bill_Special, 0) Then Exit Sub

    ' Leaving percent or amount mode undoes that discount; already being in per-product or
    ' no-discount mode needs nothing undone.
    Select Case oDiscountMode
      Case OtherDiscountMode.OtherEachProduct, OtherDiscountMode.NoDiscount
      Case OtherDiscountMode.OtherPercent
        ClearOtherPercentDiscountInTableListView()
      Case OtherDiscountMode.OtherAmount
        ClearOtherAmountDiscountInTableListView()
    End Select

    oDiscountMode = OtherDiscountMode.OtherEachProduct
    txtOtherPercentDiscount.Enabled = False
    txtOtherAmountDiscount.Enabled = False

    cmdAddOtherDiscount.Enabled = False
    cmdColEachProductDiscount.Enabled = True

    SetColorInXPButton(cmdOtherPercentDiscount, True)
    SetColorInXPButton(cmdOtherAmountDiscount, True)
    SetColorInXPButton(cmdEachProductOtherDiscount, False)

    SetEditTableListViewForEachProductDiscount()

  End Sub

  ''' <summary>
  ''' Makes the Edit cell editable only on rows whose discount-allowed cell is exactly "1"; summary
  ''' and red rows hold "0" and stay locked.
  ''' </summary>
  Private Sub SetEditTableListViewForEachProductDiscount()
    For i As Integer = 0 To xptDisplayOrderDetail.TableModel.Rows.Count - 1
      If xptDisplayOrderDetail.TableModel.Rows(i).Cells(POSITION_DISCOUNTALLOW).Text = "1" Then
        xptDisplayOrderDetail.TableModel.Rows(i).Cells(POSITION_EDITEACHPRODUCTDISCOUNT).Editable = True
      Else
        xptDisplayOrderDetail.TableModel.Rows(i).Cells(POSITION_EDITEACHPRODUCTDISCOUNT).Editable = False
      End If
    Next
  End Sub

  ''' <summary>
  ''' Switches to amount mode, undoing a percent or per-product discount first; unlike the
  ''' per-product button it does not call CheckOrderCanUseDiscount, which runs later when the amount
  ''' is applied.
  ''' </summary>
  Private Sub cmdOtherAmountDiscount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOtherAmountDiscount.Click

    If Not CanUseThisDiscountFunction(clsVariable, _transDetail, False, ManageOrderOperation.CanAddOtherPercentOrAmountDiscount) Then Exit Sub

    Select Case oDiscountMode
      Case OtherDiscountMode.OtherAmount, OtherDiscountMode.NoDiscount
      Case OtherDiscountMode.OtherPercent
        ClearOtherPercentDiscountInTableListView()
      Case OtherDiscountMode.OtherEachProduct
        ClearEachProductDiscountInTableListView()
    End Select

    oDiscountMode = OtherDiscountMode.OtherAmount
    ClearOtherPercentAndAmountTextBox()
    txtOtherPercentDiscount.Enabled = False
    txtOtherAmountDiscount.Enabled = True
    cmdAddOtherDiscount.Enabled = True
    cmdColEachProductDiscount.Enabled = False

    SetColorInXPButton(cmdOtherPercentDiscount, True)
    SetColorInXPButton(cmdOtherAmountDiscount, False)
    SetColorInXPButton(cmdEachProductOtherDiscount, True)

    ' Moves focus to the amount box, so the Enter handler points the keypad at it.
    txtOtherAmountDiscount.Select()

  End Sub

  ''' <summary>
  ''' Mirror of the amount button for percent mode.
  ''' </summary>
  Private Sub cmdOtherPercentDiscount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOtherPercentDiscount.Click

    If Not CanUseThisDiscountFunction(clsVariable, _transDetail, False, ManageOrderOperation.CanAddOtherPercentOrAmountDiscount) Then Exit Sub

    Select Case oDiscountMode
      Case OtherDiscountMode.OtherPercent, OtherDiscountMode.NoDiscount
      Case OtherDiscountMode.OtherAmount
        ClearOtherAmountDiscountInTableListView()
      Case OtherDiscountMode.OtherEachProduct
        ClearEachProductDiscountInTableListView()
    End Select

    oDiscountMode = OtherDiscountMode.OtherPercent
    ClearOtherPercentAndAmountTextBox()
    txtOtherAmountDiscount.Enabled = False
    txtOtherPercentDiscount.Enabled = True
    cmdAddOtherDiscount.Enabled = True
    cmdColEachProductDiscount.Enabled = False

    SetColorInXPButton(cmdOtherPercentDiscount, False)
    SetColorInXPButton(cmdOtherAmountDiscount, True)
    SetColorInXPButton(cmdEachProductOtherDiscount, True)

    txtOtherPercentDiscount.Select()

  End Sub

  ''' <summary>
  ''' Takes the percent discount off each product row by adding column 7 back into the sale price
  ''' (90 + 10 gives 100, with 0.00 in column 7), does the same in oDiscountOrderList, then zeroes
  ''' the stored percent and recalculates.
  ''' </summary>
  Private Sub ClearOtherPercentDiscountInTableListView()

    ClearOtherPercentAndAmountTextBox()

    Dim dTotalPrice As Decimal
    Dim dOtherPercentDiscount As Decimal

    For i As Integer = 0 To xptDisplayOrderDetail.TableModel.Rows.Count - 1

      ' Summary and blank rows carry no line figures and are skipped.
      Select Case xptDisplayOrderDetail.TableModel.Rows(i).Cells(POSITION_ORDERDETAILID).Text
        Case ORDERID_FOROTHERAMOUNTDISCOUNT, ORDERID_FORVOUCHERDISCOUNT, _
             ORDERID_FORSUMMARY, ORDERID_FORSUBTOTAL, ORDERID_FORBLANKLINE
          '//Do nothing, for Summary and Blank Line
        Case Else
          ' A blank or non-numeric column 7 counts as zero.
          If Not IsNumeric(xptDisplayOrderDetail.TableModel.Rows(i).Cells(POSITION_OTHERDISCOUNTPRICE).Text) Then
            dOtherPercentDiscount = 0
          Else
            dOtherPercentDiscount = CDec(xptDisplayOrderDetail.TableModel.Rows(i).Cells(POSITION_OTHERDISCOUNTPRICE).Text)
          End If
          dTotalPrice = CDec(xptDisplayOrderDetail.TableModel.Rows(i).Cells(POSITION_SALEPRICE).Text)
          dTotalPrice = dTotalPrice + dOtherPercentDiscount
          xptDisplayOrderDetail.TableModel.Rows(i).Cells(POSITION_OTHERDISCOUNTPRICE).Text = Format(0, clsUtilData.StringFormat_Price)
          xptDisplayOrderDetail.TableModel.Rows(i).Cells(POSITION_SALEPRICE).Text = Format(dTotalPrice, clsUtilData.StringFormat_Price)
      End Select

    Next

    For Each tDiscountOrderData As OtherDiscountOrder_Data In oDiscountOrderList
      tDiscountOrderData.SalePrice += tDiscountOrderData.OtherDiscountPrice
      tDiscountOrderData.OtherDiscountPrice = 0
    Next

    _transDetail.TransactionDiscountDetail.OtherPercentDiscount = 0
    CalculateOtherDiscountAndUpdateSummaryInTableListview(True)

  End Sub

  ''' <summary>
  ''' The amount discount has no per-row figures, so zeroing it and recalculating is enough; the
  ''' other-amount summary row is dropped on redraw because the value is no longer above zero.
  ''' </summary>
  Private Sub ClearOtherAmountDiscountInTableListView()
    ClearOtherPercentAndAmountTextBox()
    _transDetail.TransactionDiscountDetail.OtherAmountDiscount = 0
    CalculateOtherDiscountAndUpdateSummaryInTableListview(True)
  End Sub

  ''' <summary>
  ''' Rebuilds the rows below the products: optionally recalculates all discounts first, removes the
  ''' old summary rows, and appends subtotal, voucher, other-amount, service charge, VAT,
  ''' exempt-VAT, grand-total and promotion rows from TransactionSummary.
  ''' </summary>
  Private Sub CalculateOtherDiscountAndUpdateSummaryInTableListview(ByVal calculateDiscount As Boolean)

    Dim dOtherAmountDiscount As Decimal
    Dim dOtherVoucherDiscount As Decimal
    Dim sTextInString As String
    Dim iRowIndex As Integer

    Dim dTotalAmount As Decimal
    Dim dTotalPriceWithoutDiscount As Decimal
    Dim dTotalDiscount As Decimal
    Dim dTotalOtherDiscount As Decimal
    Dim dTotalPriceWithOtherDiscount As Decimal
    Dim dCalculateDiscountPrice As Decimal

    ' Callers pass False when TransactionSummary was just recalculated and True after changing a
    ' discount value.
    If calculateDiscount Then
      sTextInString = ""
      CalculateDiscountForNormalTransaction(clsVariable, _transDetail, DiscountType.CompressAllDiscount, True, sTextInString)
    End If

    For iRowIndex = 0 To xptDisplayOrderDetail.TableModel.Rows.Count - 1
      ' Example: 5 rows with summaries at 3 and 4 — remove 3 (count 4, index 2), next 3 is the old
      ' row 4, remove it (count 3, index 2), next 3 equals count, so the loop exits.
      If iRowIndex = xptDisplayOrderDetail.TableModel.Rows.Count Then Exit For
      Select Case xptDisplayOrderDetail.TableModel.Rows(iRowIndex).Cells(POSITION_ORDERDETAILID).Text
        Case ORDERID_FORSUMMARY, ORDERID_FOROTHERAMOUNTDISCOUNT, ORDERID_FORVOUCHERDISCOUNT, ORDERID_FORSUBTOTAL, ORDERID_FORBLANKLINE
        Case Else
          Continue For
      End Select
      xptDisplayOrderDetail.TableModel.Rows.RemoveAt(iRowIndex)
      iRowIndex = iRowIndex - 1
    Next

    dTotalAmount = 0
    dTotalPriceWithoutDiscount = 0
    dTotalOtherDiscount = 0
    dTotalPriceWithOtherDiscount = 0
    dTotalDiscount = 0
    dTotalOtherDiscount = 0
    dTotalPriceWithOtherDiscount = 0

    ' Cancelled lines add nothing to quantity or pre-discount total; prices follow the same basis
    ' as the product rows.
    For Each tOrderDetail As Data_OrderDetail In _transDetail.OrderList

      Select Case _transDetail.TransactionDiscountDetail.CalculateDiscountFrom
        Case CalculateDiscountProductBy.Cal_ByAmount
          dCalculateDiscountPrice = tOrderDetail.fAmount * tOrderDetail.fRetailPricePerUnit
        Case Else
          dCalculateDiscountPrice = tOrderDetail.fTotalPrice
      End Select

      Select Case tOrderDetail.iOrderStatus
        Case clsFrontEnum.OrderDetailStatus.OrderCancelMaster, clsFrontEnum.OrderDetailStatus.OrderCancelChild
          '//Do nothing because the product is cancel!        
        Case Else
          dTotalAmount = dTotalAmount + tOrderDetail.fAmount
          dTotalPriceWithoutDiscount = dTotalPriceWithoutDiscount + dCalculateDiscountPrice
      End Select

    Next

    ' Order-level discounts and the other discounts are subtracted from the subtotal; voucher and
    ' other-amount discounts get their own rows, so 1000 - 50 - 100 gives a subtotal of 850.
    dTotalDiscount = _transDetail.TransactionSummary.fDiscount_Coupon + _transDetail.TransactionSummary.fDiscount_Member + _transDetail.TransactionSummary.fDiscount_PriceNPromotion + _
                     _transDetail.TransactionSummary.fDiscount_Staff + _transDetail.TransactionSummary.fDiscount_PricePromotion
    dTotalOtherDiscount = _transDetail.TransactionSummary.fDiscount_OtherEachProduct + _transDetail.TransactionSummary.fDiscount_OtherPercent
    dTotalPriceWithOtherDiscount = dTotalPriceWithoutDiscount - dTotalDiscount - dTotalOtherDiscount

    ' An empty row tagged as a subtotal row, so it shows as a blue, non-editable separator above
    ' the totals.
    InsertDataIntoTableListview("", "", "", "", "", -1, "", "", CStr(-1), ORDERID_FORSUBTOTAL, CStr(0), CStr(0), 0)

    InsertDataIntoTableListview(GetLanguageText(grpPrintOrderAndDeivery, 32, "Sub Total"), _
                                Format(dTotalAmount, clsUtilData.StringFormat_Amount), _
                                Format(dTotalPriceWithoutDiscount, clsUtilData.StringFormat_Price), _
                                Format(dTotalDiscount, clsUtilData.StringFormat_Price), _
                                "", -1, _
                                Format(dTotalOtherDiscount, clsUtilData.StringFormat_Price), _
                                Format(dTotalPriceWithOtherDiscount, clsUtilData.StringFormat_Price), CStr(-1), ORDERID_FORSUBTOTAL, CStr(0), CStr(0), 0)

    'Display Voucher
    dOtherVoucherDiscount = 0
    ' Voucher rows appear only when the used voucher amounts add up to non-zero; each promotion
    ' entry with PromotionTypeID 5 is then listed with its discount shown as a negative number.
    For Each tUseVoucherDetail As VoucherDetail_Data In _transDetail.TransactionDiscountDetail.VoucherDetailList
      dOtherVoucherDiscount = dOtherVoucherDiscount + tUseVoucherDetail.UseAmount
    Next
    If dOtherVoucherDiscount <> 0 Then
      InsertDataIntoTableListview("", "", "", "", "", -1, "", "", CStr(-1), ORDERID_FORBLANKLINE, CStr(0), CStr(0), 0)

      For Each tSummaryByPromotionName As Data_DiscountSummaryByPromotionName In _transDetail.TransactionSummary.SummaryByPromotionNameList
        If tSummaryByPromotionName.PromotionTypeID = 5 Then
          InsertDataIntoTableListview(tSummaryByPromotionName.PromotionName, "", "", "", "", -1, "", Format(-tSummaryByPromotionName.PromotionDiscountPrice, clsUtilData.StringFormat_Price), CStr(-1), ORDERID_FORVOUCHERDISCOUNT, CStr(0), CStr(0), 0)
        End If
      Next

    End If

    'Insert Other Amount Discount
    If _transDetail.TransactionDiscountDetail.OtherAmountDiscount > 0 Then
      InsertDataIntoTableListview("", "", "", "", "", -1, "", "", CStr(-1), ORDERID_FORBLANKLINE, CStr(0), CStr(0), 0)
      InsertDataIntoTableListview(GetLanguageText(grpPrintOrderAndDeivery, 5, "ส่วนลดอื่นๆ"), "", "", "", "", -1, "", Format(-_transDetail.TransactionDiscountDetail.OtherAmountDiscount, clsUtilData.StringFormat_Price), CStr(-1), ORDERID_FOROTHERAMOUNTDISCOUNT, CStr(0), CStr(0), 0)
    End If

    'Display Summary
    Dim displayVAT As Object = clsUtilData.POSShopProperty("DisplayReceiptVATableType")
    If displayVAT = 2 Then
      If _transDetail.TransactionSummary.ServiceCharge.fServiceChargeWithoutVAT > 0 Then
        sTextInString = GetLanguageText(grpPrintOrderAndDeivery, 6, "Service charge") & " " & Format(clsUtilData.POSServiceCharge, clsUtilData.StringFormat_Percent) & "%"
        InsertDataIntoTableListview(sTextInString, "", "", "", "", -1, "", Format(_transDetail.TransactionSummary.ServiceCharge.fServiceChargeWithoutVAT, clsUtilData.StringFormat_Price), CStr(-1), ORDERID_FORSUMMARY, CStr(0), CStr(0), 0)
      End If
      If _transDetail.TransactionSummary.fOtherIncomeSummary > 0 Then
        ' A single income line shows its own name; more than one share a generic label.
        If _transDetail.OtherIncomeList.Count = 1 Then
          sTextInString = _transDetail.OtherIncomeList(0).IncomeDisplayName
        Else
          sTextInString = GetLanguageText(grpPaymentTransaction, 44, "ค่าอื่น ๆ")
        End If
        InsertDataIntoTableListview(sTextInString, "", "", "", "", -1, "", Format(_transDetail.TransactionSummary.fOtherIncomeSummary, clsUtilData.StringFormat_Price), CStr(-1), ORDERID_FORSUMMARY, CStr(0), CStr(0), 0)
      End If
      ' dOtherAmountDiscount is reused here as the VAT total, not a discount.
      dOtherAmountDiscount = _transDetail.TransactionSummary.ServiceCharge.fServiceChargeExcludeVAT + _transDetail.TransactionSummary.TransactionProductVAT.fPriceExcludeVAT + _
                             _transDetail.TransactionSummary.fOtherIncomeSummaryVAT
      If dOtherAmountDiscount > 0 Then
        sTextInString = GetLanguageText(grpPrintOrderAndDeivery, 7, "VAT") & " " & Format(clsUtilData.POSShopVAT, clsUtilData.StringFormat_Percent) & "%"
        InsertDataIntoTableListview(sTextInString, "", "", "", "", -1, "", Format(dOtherAmountDiscount, clsUtilData.StringFormat_Price), CStr(-1), ORDERID_FORSUMMARY, CStr(0), CStr(0), 0)
      End If
    Else
      If _transDetail.TransactionSummary.ServiceCharge.fServiceChargePrice > 0 Then
        sTextInString = GetLanguageText(grpPrintOrderAndDeivery, 8, "Service charge(รวม VAT แล้ว)") & " " & Format(clsUtilData.POSServiceCharge, clsUtilData.StringFormat_Percent) & "%"
        InsertDataIntoTableListview(sTextInString, "", "", "", "", -1, "", Format(_transDetail.TransactionSummary.ServiceCharge.fServiceChargePrice, clsUtilData.StringFormat_Price), CStr(-1), ORDERID_FORSUMMARY, CStr(0), CStr(0), 0)
      End If
      If _transDetail.TransactionSummary.fOtherIncomeSummary > 0 Then
        If _transDetail.OtherIncomeList.Count = 1 Then
          sTextInString = _transDetail.OtherIncomeList(0).IncomeDisplayName
        Else
          sTextInString = GetLanguageText(grpPaymentTransaction, 44, "ค่าอื่น ๆ")
        End If
        InsertDataIntoTableListview(sTextInString, "", "", "", "", -1, "", Format(_transDetail.TransactionSummary.fOtherIncomeSummary + _transDetail.TransactionSummary.fOtherIncomeSummaryVAT, clsUtilData.StringFormat_Price), CStr(-1), ORDERID_FORSUMMARY, CStr(0), CStr(0), 0)
      End If
      If _transDetail.TransactionSummary.TransactionProductVAT.fPriceExcludeVAT > 0 Then
        sTextInString = GetLanguageText(grpPrintOrderAndDeivery, 9, "Exl. VAT") & " " & Format(clsUtilData.POSShopVAT, clsUtilData.StringFormat_Percent) & "%"
        InsertDataIntoTableListview(sTextInString, "", "", "", "", -1, "", Format(_transDetail.TransactionSummary.TransactionProductVAT.fPriceExcludeVAT, clsUtilData.StringFormat_Price), CStr(-1), ORDERID_FORSUMMARY, CStr(0), CStr(0), 0)
      End If
    End If

    'Display Exemmpt Vat
    If _transDetail.TransactionSummary.fExemptVAT <> 0 Then
      sTextInString = GetLanguageText(grpPrintOrderAndDeivery, 35, "Exempt VAT")
      InsertDataIntoTableListview(sTextInString, "", "", "", "", -1, "", Format(_transDetail.TransactionSummary.fExemptVAT, clsUtilData.StringFormat_Price), CStr(-1), ORDERID_FORSUMMARY, CStr(0), CStr(0), 0)
    End If

    'Display Grand Total
    InsertDataIntoTableListview("", "", "", "", "", -1, "", "", CStr(-1), ORDERID_FORBLANKLINE, CStr(0), CStr(0), 0)

    ' Text group 13 is used for the grand-total and promotion-summary labels instead of the print
    ' group.
    sTextInString = GetLanguageText(13, 10, "ราคารวมทั้งหมด")
    InsertDataIntoTableListview(sTextInString, "", "", "", "", -1, "", Format(_transDetail.TransactionSummary.fGrandTotalPrice, clsUtilData.StringFormat_Price), CStr(-1), ORDERID_FORSUMMARY, CStr(0), CStr(0), 0)

    ' Lists each promotion's discount in column 3 and their sum on a total row;
    ' dOtherAmountDiscount is reused as the running sum (30 + 20 gives 50).
    If _transDetail.TransactionSummary.SummaryByPromotionNameList.Count > 0 Then

      InsertDataIntoTableListview("", "", "", "", "", -1, "", "", CStr(-1), ORDERID_FORBLANKLINE, CStr(0), CStr(0), 0)

      sTextInString = GetLanguageText(13, 16, "สรุปโปรโมชั่น")
      InsertDataIntoTableListview(sTextInString, "", "", "", "", -1, "", "", CStr(-1), ORDERID_FORSUMMARY, CStr(0), CStr(0), 0)
      dOtherAmountDiscount = 0
      For Each tSummaryByPromotionName As Data_DiscountSummaryByPromotionName In _transDetail.TransactionSummary.SummaryByPromotionNameList
        sTextInString = CStr(tSummaryByPromotionName.PromotionDiscountPrice)
        InsertDataIntoTableListview(tSummaryByPromotionName.PromotionName, "", Format(tSummaryByPromotionName.PromotionDiscountPrice, clsUtilData.StringFormat_Price), "", "", -1, "", "", CStr(-1), ORDERID_FORSUMMARY, CStr(0), CStr(0), 0)
        dOtherAmountDiscount = dOtherAmountDiscount + tSummaryByPromotionName.PromotionDiscountPrice
      Next

      sTextInString = GetLanguageText(13, 17, "รวมส่วนลด")
      InsertDataIntoTableListview(sTextInString, "", Format(dOtherAmountDiscount, clsUtilData.StringFormat_Price), "", "", -1, "", "", CStr(-1), ORDERID_FORSUMMARY, CStr(0), CStr(0), 0)
    End If

    ' The big label below the grid shows the same grand total as the last total row.
    lblSalePrice.Text = Format(_transDetail.TransactionSummary.fGrandTotalPrice, clsUtilData.StringFormat_Price)

  End Sub

  ''' <summary>
  ''' Leaving per-product mode: blanks column 5 on every row, adds each product row's column 7 back
  ''' into its sale price, clears the per-product flag and recalculates; oDiscountOrderList is not
  ''' touched here.
  ''' </summary>
  Private Sub ClearEachProductDiscountInTableListView()
    Dim dTotalPrice As Decimal
    Dim dOtherDiscountPrice As Decimal


    ClearOtherPercentAndAmountTextBox()

    For i As Integer = 0 To xptDisplayOrderDetail.TableModel.Rows.Count - 1

      xptDisplayOrderDetail.TableModel.Rows(i).Cells(POSITION_EACHPRODUCTDISCOUNTPRICE).Text = ""

      Select Case xptDisplayOrderDetail.TableModel.Rows(i).Cells(POSITION_ORDERDETAILID).Text
        Case ORDERID_FOROTHERAMOUNTDISCOUNT, ORDERID_FORVOUCHERDISCOUNT, ORDERID_FORSUMMARY, _
             ORDERID_FORSUBTOTAL, ORDERID_FORBLANKLINE
          '//Do nothing, for Summary and Blank Line
        Case Else

          If Not IsNumeric(xptDisplayOrderDetail.TableModel.Rows(i).Cells(POSITION_OTHERDISCOUNTPRICE).Text) Then
            dOtherDiscountPrice = 0
          Else
            dOtherDiscountPrice = CDec(xptDisplayOrderDetail.TableModel.Rows(i).Cells(POSITION_OTHERDISCOUNTPRICE).Text)
          End If
          dTotalPrice = CDec(xptDisplayOrderDetail.TableModel.Rows(i).Cells(POSITION_SALEPRICE).Text)
          dTotalPrice = dTotalPrice + dOtherDiscountPrice
          xptDisplayOrderDetail.TableModel.Rows(i).Cells(POSITION_OTHERDISCOUNTPRICE).Text = Format(0, clsUtilData.StringFormat_Price)
          xptDisplayOrderDetail.TableModel.Rows(i).Cells(POSITION_SALEPRICE).Text = Format(dTotalPrice, clsUtilData.StringFormat_Price)
      End Select

    Next

    _transDetail.TransactionDiscountDetail.HasEachProductDiscount = False
    CalculateOtherDiscountAndUpdateSummaryInTableListview(True)

  End Sub

  ''' <summary>
  ''' The button only works in percent or amount mode; the handler itself checks the mode.
  ''' </summary>
  Private Sub cmdAddOtherDiscount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddOtherDiscount.Click

    CheckValidDataAndInsertOtherPercentOrAmountDiscount()

  End Sub

  ''' <summary>
  ''' Opens the per-line dialog for the clicked row, then copies the edited entry back into that
  ''' row's cells and recalculates the summary; any exception is shown together with the step
  ''' reached and logged to the DB.
  ''' </summary>
  Private Sub CalculateEachProductOtherDiscount(ByVal row As Integer)

    If Not CanUseThisDiscountFunction(clsVariable, _transDetail, False, ManageOrderOperation.CanAddOtherPercentOrAmountDiscount) Then Exit Sub

    Dim sDiscountPriceInString As String
    Dim dOtherDiscountPrice As Decimal
    Dim dSalePrice As Decimal
    Dim oEachOtherDiscountForm As frmEachProductOtherDiscount
    Dim tOtherDiscountOrderData As OtherDiscountOrder_Data
    Dim tOtherDiscountOrderData_Child As OtherDiscountOrder_Data
    Dim indexItem As Integer
    Dim processText As String = "Start Calculate Each Other Discount"
    Dim isDisplayAtProductSetParent As Boolean
    Dim index1, index2 As Integer

    Try

      indexItem = -1
      ' Matches the list entry to the row through the order-id cell; rows without a matching
      ' OrderID, such as summary rows, end the method without opening the dialog.
      For index1 = 0 To oDiscountOrderList.Count - 1
        tOtherDiscountOrderData = oDiscountOrderList.Item(index1)
        If tOtherDiscountOrderData.OrderID = xptDisplayOrderDetail.TableModel.Rows(row).Cells(POSITION_ORDERDETAILID).Text Then
          indexItem = index1
          Exit For
        End If
      Next

      'Check Product
      If indexItem = -1 Then Exit Sub

      ' The dialog gets the index and the shared list, and its edits to the entry are read back
      ' from the list after it closes.
      oEachOtherDiscountForm = New frmEachProductOtherDiscount(clsVariable, _transDetail, indexItem, oDiscountOrderList)
      processText = "Display Each Other Discount Form"
      oEachOtherDiscountForm.ShowDialog()
      oEachOtherDiscountForm.Dispose()

      tOtherDiscountOrderData = oDiscountOrderList.Item(indexItem)
      isDisplayAtProductSetParent = False
      ' When set prices are shown at the parent, a type 6 or 7 line shows its own figures plus
      ' those of its linked priced flex children.
      If clsUtilData.POSDisplayPriceAtProductSetParent Then
        Select Case tOtherDiscountOrderData.ProductSetType
          Case 6, 7
            isDisplayAtProductSetParent = True
        End Select
      End If


      processText = "Update Discount In TableListView"
      dOtherDiscountPrice = tOtherDiscountOrderData.OtherDiscountPrice
      dSalePrice = tOtherDiscountOrderData.SalePrice

      If isDisplayAtProductSetParent Then
        'Find Child
        For index2 = 0 To oDiscountOrderList.Count - 1
          tOtherDiscountOrderData_Child = oDiscountOrderList.Item(index2)
          ' Example: parent 10 discount and 90 sale plus a child with 5 and 45 gives 15 and 135 in
          ' the parent row.
          If tOtherDiscountOrderData_Child.OrderLinkID = tOtherDiscountOrderData.OrderID And tOtherDiscountOrderData_Child.IsFlexProductWithPrice Then
            dOtherDiscountPrice += tOtherDiscountOrderData_Child.OtherDiscountPrice
            dSalePrice += tOtherDiscountOrderData_Child.SalePrice
          End If
        Next
      End If

      ' A percent entry shows its percentage ("10 %"), an amount entry shows the combined price,
      ' and zero in either case shows as blank.
      If tOtherDiscountOrderData.IsEachOtherPercent = 1 Then
        If tOtherDiscountOrderData.EachOtherDiscount = 0 Then
          sDiscountPriceInString = ""
        Else
          sDiscountPriceInString = Format(tOtherDiscountOrderData.EachOtherDiscount, clsUtilData.StringFormat_Percent) & " %"
        End If
      Else
        If dOtherDiscountPrice = 0 Then
          sDiscountPriceInString = ""
        Else
          sDiscountPriceInString = Format(dOtherDiscountPrice, clsUtilData.StringFormat_Price)
        End If
      End If
      xptDisplayOrderDetail.TableModel.Rows(row).Cells(POSITION_EACHPRODUCTDISCOUNTPRICE).Text = sDiscountPriceInString
      xptDisplayOrderDetail.TableModel.Rows(row).Cells(POSITION_OTHERDISCOUNTPRICE).Text = Format(dOtherDiscountPrice, clsUtilData.StringFormat_Price)
      xptDisplayOrderDetail.TableModel.Rows(row).Cells(POSITION_SALEPRICE).Text = Format(dSalePrice, clsUtilData.StringFormat_Price)

      ' Set after any return from the dialog, even if nothing was changed there.
      _transDetail.TransactionDiscountDetail.HasEachProductDiscount = True

      processText = "Calculate Other Discount And Update Summary"
      CalculateOtherDiscountAndUpdateSummaryInTableListview(True)

      'Update _transDetail
      _changeInDiscount = True
      _isClearDiscount = 0

    Catch ex As Exception
      processText = processText & " : " & ex.ToString
      POSFrontAuthorizeAndMessage.MessageDialog(processText, "Error", MessageBoxIcon.Error)
      POSUtilSQL.InsertErrorDetail(clsVariable.POSDBUtil, clsVariable.POSConn, processText)
    End Try

  End Sub

  ''' <summary>
  ''' Only the column-6 Edit button is handled, passing the row index of the clicked cell.
  ''' </summary>
  Private Sub xptDisplayOrderDetail_CellButtonClicked(ByVal sender As Object, ByVal e As XPTable.Events.CellButtonEventArgs) Handles xptDisplayOrderDetail.CellButtonClicked

    Select Case e.Column
      Case 6
        CalculateEachProductOtherDiscount(e.Cell.Row.Index)
    End Select

  End Sub

  Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
    Me.Close()
  End Sub

  ''' <summary>
  ''' Each digit key appends its character to whichever discount box last had focus.
  ''' </summary>
  Private Sub cmdKeyPadOne_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadOne.Click
    InsertKeyPadTextIntoTextBox(txtTarget, "1")
  End Sub

  Private Sub cmdKeyPadTwo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadTwo.Click
    InsertKeyPadTextIntoTextBox(txtTarget, "2")
  End Sub

  Private Sub cmdKeyPadThree_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadThree.Click
    InsertKeyPadTextIntoTextBox(txtTarget, "3")
  End Sub

  Private Sub cmdKeyPadFour_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadFour.Click
    InsertKeyPadTextIntoTextBox(txtTarget, "4")
  End Sub

  Private Sub cmdKeyPadFive_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadFive.Click
    InsertKeyPadTextIntoTextBox(txtTarget, "5")
  End Sub

  Private Sub cmdKeyPadSix_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadSix.Click
    InsertKeyPadTextIntoTextBox(txtTarget, "6")
  End Sub

  Private Sub cmdKeyPadSeven_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadSeven.Click
    InsertKeyPadTextIntoTextBox(txtTarget, "7")
  End Sub

  Private Sub cmdKeyPadEight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadEight.Click
    InsertKeyPadTextIntoTextBox(txtTarget, "8")
  End Sub

  Private Sub cmdKeyPadNine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadNine.Click
    InsertKeyPadTextIntoTextBox(txtTarget, "9")
  End Sub

  Private Sub cmdKeyPadZero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadZero.Click
    InsertKeyPadTextIntoTextBox(txtTarget, "0")
  End Sub

  Private Sub cmdKeyPadPoint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadPoint.Click
    InsertKeyPadTextIntoTextBox(txtTarget, ".", True)
  End Sub

  ''' <summary>
  ''' Removes the last character; does nothing on an empty box.
  ''' </summary>
  Private Sub cmdKeyPadBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadBack.Click
    If txtTarget.Text <> "" Then
      txtTarget.Text = Mid(txtTarget.Text, 1, Len(txtTarget.Text) - 1)
    End If
  End Sub

  Private Sub cmdKeyPadClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdKeyPadClear.Click
    txtTarget.Text = ""
  End Sub

  ''' <summary>
  ''' Keeps the keypad writing into the box the user last entered.
  ''' </summary>
  Private Sub txtOtherDiscount_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtOtherAmountDiscount.Enter, txtOtherPercentDiscount.Enter
    txtTarget = CType(sender, TextBox)
  End Sub

  ''' <summary>
  ''' Lets only digits, Backspace and a single decimal point through; Enter applies the value in
  ''' percent or amount mode, and every other key is swallowed.
  ''' </summary>
  Private Sub txtOtherDiscount_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtOtherAmountDiscount.KeyPress, txtOtherPercentDiscount.KeyPress

    Dim Key As String = e.KeyChar

    Select Case AscW(Key)
      Case 13
        Select Case oDiscountMode
          Case OtherDiscountMode.OtherPercent, OtherDiscountMode.OtherAmount
            CheckValidDataAndInsertOtherPercentOrAmountDiscount()
        End Select
      Case 48 To 57
        Exit Sub
      Case 8 '//BackSpace
        Exit Sub
      Case 46 '//Key .
        '//.(Point) can insert only 1 Key
        If InStr(sender.Text, ".") > 0 Then
          e.Handled = True
        End If
      Case Else
        '//To Prevent User insert other key except number
        e.Handled = True

    End Select
  End Sub

  ''' <summary>
  ''' Per-order figures shared with frmEachProductOtherDiscount; its fields are public and changed
  ''' in place, so edits made in the dialog are visible here afterwards.
  ''' </summary>
  Friend Class OtherDiscountOrder_Data
    Public OrderID As Integer
    Public ProductName As String
    Public TotalPrice As Decimal
    ''' <summary>
    ''' Sum of promotion, member, staff, coupon and voucher discounts for the line, taken before any
    ''' product-set aggregation.
    ''' </summary>
    Public AllDiscountPrice As Decimal
    ''' <summary>
    ''' Combined per-product and bill-percent discount for the line.
    ''' </summary>
    Public OtherDiscountPrice As Decimal
    Public SalePrice As Decimal
    Public MinimumPrice As Decimal
    Public ProductSetType As Integer
    Public IsFlexProductWithPrice As Boolean
    Public DiscountAllow As Integer
    Public EachOtherDiscount As Decimal
    ''' <summary>
    ''' 1 when EachOtherDiscount is a percentage, 0 when it is an amount, -1 when the line has no
    ''' per-product setting.
    ''' </summary>
    Public IsEachOtherPercent As Integer
    Public OrderLinkID As Integer

    ''' <summary>
    ''' Copies each argument into the field of the same meaning; otherDiscount goes to
    ''' OtherDiscountPrice and eachOtherPrice to EachOtherDiscount.
    ''' </summary>
    Public Shared Function InsertNewOtherDiscountData(ByVal orderID As Integer, ByVal productName As String, ByVal totalPrice As Decimal, _
                                               ByVal allDiscountPrice As Decimal, ByVal otherDiscount As Decimal, ByVal salePrice As Decimal, _
                                               ByVal minPrice As Decimal, ByVal productSet As Integer, ByVal isFlexWithPrice As Boolean, _
                                               ByVal discountAllow As Integer, ByVal eachOtherPrice As Decimal, ByVal isEachOtherPercent As Integer, _
                                               ByVal orderLinkID As Integer) As OtherDiscountOrder_Data
      Dim data As New OtherDiscountOrder_Data
      data.OrderID = orderID
      data.ProductName = productName
      data.TotalPrice = totalPrice
      data.AllDiscountPrice = allDiscountPrice
      data.OtherDiscountPrice = otherDiscount
      data.SalePrice = salePrice
      data.MinimumPrice = minPrice
      data.ProductSetType = productSet
      data.IsFlexProductWithPrice = isFlexWithPrice
      data.DiscountAllow = discountAllow
      data.EachOtherDiscount = eachOtherPrice
      data.IsEachOtherPercent = isEachOtherPercent
      data.OrderLinkID = orderLinkID
      Return data
    End Function

  End Class

  ''' <summary>
  ''' Current editing mode of the form; LoadCurrentOtherDiscount falls back to NoDiscount when no
  ''' other discount is stored.
  ''' </summary>
  Friend Enum OtherDiscountMode
    OtherPercent = 0
    OtherAmount = 1
    OtherEachProduct = 2
    NoDiscount = 3
  End Enum


End Class
