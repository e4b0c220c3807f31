' Lets a user pick kitchen display (KDS) order lines of one transaction and move them to the front
' of the KDS queue. On load or refresh, the form reads the transaction's KDS displays and keeps
' the eligible detail lines. Each kept line goes into the list view and, at the same index, into
' orderForJumpList. When the user confirms, every checked row is looked up by that index. For each
' one, the KDS order is moved first and a history row is written, all inside one serializable
' database transaction.
Imports POSTypeClass
Imports FrontUtil
Imports POSMySQL
Imports POSDBSQLFront
Imports POSAuthorizeAndMessageModule
Imports POSOrderProcessSQL
Imports clsAdjustFormAndControl
Imports MySql.Data.MySqlClient
Imports pRoMiSeUtil

Friend Class frmKDSJumpToFirstOrder

    '===========================================================================================
    Private _transDetail As Data_TransactionDetail
    ''' <summary>
    ''' The staff ID and reason passed in by the caller are written unchanged into every history row
    ''' this form inserts.
    ''' </summary>
    Private _jumpStaffID As Integer
    Private _jumpReason As String
    '===========================================================================================
    Private clsVariable As ClassGlobalVariable
    ''' <summary>
    ''' Design-time size, which is scaled to the current screen resolution in the constructor.
    ''' </summary>
    Private Const FORM_WIDTH As Integer = 939
    Private Const FORM_HEIGHT As Integer = 665
    '===========================================================================================
    Private Const POSITION_ORDERNO As Integer = 0
    Private Const POSITION_PRODUCTNAME As Integer = 1
    Private Const POSITION_AMOUNT As Integer = 2
    Private Const POSITION_SUBMITORDERDATETIME As Integer = 3
    Private Const POSITION_KDSORDERNO As Integer = 4
    '===========================================================================================
    Private orderForJumpList As List(Of KDSJumpOrder_Data)

    Public Sub New(ByVal clsGlobal As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, _
                   ByVal jumpOrderStaffID As Integer, ByVal jumpOrderReason As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        clsVariable = clsGlobal
        SetControlPropertyInForm()

        ' Texts are set before scaling, so AdjustControlByScreenResolution works on controls that
        ' already hold their final captions.
        Me.Size = AdjustForm.AdjustSizeByScreenResolution(New Size(FORM_WIDTH, FORM_HEIGHT))
        AdjustForm.AdjustControlByScreenResolution(Me)

        _transDetail = transDetail
        _jumpStaffID = jumpOrderStaffID
        _jumpReason = jumpOrderReason

    End Sub

    ''' <summary>
    ''' Keeps the IDs and values needed for the KDS update and the history row. ProductName here is
    ''' the detail's own name, not the header-prefixed text shown in the list.
    ''' </summary>
    Private Class KDSJumpOrder_Data
        Public OrderID As Integer
        Public ProductID As Integer
        Public ProductName As String
        Public ProductAmount As Decimal
        Public ProductSetType As Integer
        Public TableID As Integer
        Public TableName As String

        Public Shared Function NewKDSJumpOrder(ByVal orderID As Integer, ByVal productID As Integer, ByVal productName As String, _
                                               ByVal productAmount As Decimal, ByVal productSetType As Integer, _
                                               ByVal tableID As Integer, ByVal tableName As String) As KDSJumpOrder_Data

            Dim printData As New KDSJumpOrder_Data
            printData.OrderID = orderID
            printData.ProductID = productID
            printData.ProductName = productName
            printData.ProductAmount = productAmount
            printData.ProductSetType = productSetType
            printData.TableID = tableID
            printData.TableName = tableName

            Return printData

        End Function

    End Class


    ''' <summary>
    ''' The cells are added in column order: a blank order number, the product name, the amount
    ''' formatted with StringFormat_Amount, the submit time and the KDS order number.
    ''' </summary>
    Private Sub InsertOrderDataIntoListview(ByVal productName As String, ByVal amount As Decimal, _
                                             ByVal submitDatetime As String, ByVal kdsOrderNo As String)

        Dim orderItem As New ListViewItem

        orderItem.Text = ""
        orderItem.SubItems.Add(productName)
        orderItem.SubItems.Add(Format(amount, clsUtilData.StringFormat_Amount))
        orderItem.SubItems.Add(submitDatetime)
        orderItem.SubItems.Add(kdsOrderNo)

        lvwOrderDetail.Items.Add(orderItem)

    End Sub
    ''' <summary>
    ''' Rebuilds the list view and orderForJumpList together from scratch, so both stay
    ''' index-aligned and any earlier checks are dropped.
    ''' </summary>
    Private Sub InitialKDSOrderInListviewAndList()

        orderForJumpList = New List(Of frmKDSJumpToFirstOrder.KDSJumpOrder_Data)
        lvwOrderDetail.Items.Clear()

        Dim kdsDisplay As Data_KDSDisplay
        Dim kdsDisplayList As New List(Of Data_KDSDisplay)

        Dim kdsDetail As Data_KDSDetail
        Dim strProductName As String
        Dim strSubmitTime As String

        Dim strKDSOrderNo As String

        Dim errMsg As String = ""
        If (POSOrderProcessSQL.POSOrderProcessSQL.KDS_GetKDSDisplayListForTransaction(clsVariable.POSDBUtil, clsVariable.POSConn, _
                                                               clsUtilData.POSShopID, clsUtilData.POSCurrentDate, _
                                                                   _transDetail.TransactionID, _transDetail.ComputerID, _
                                                                   Data_KDSDisplay.DisplayType.Both, _
                                                                   Data_KDSDisplay.OrderingType.Both, _
                                                               kdsDisplayList, errMsg) = False) Then

            ' If loading fails, the list stays empty because it was already cleared above. OK is
            ' disabled so nothing can be submitted until a refresh succeeds.
            POSFrontAuthorizeAndMessage.MessageDialog(errMsg, POSLanguageFunction.GetLanguageText(10, 6, "ไม่สามารถดำเนินการต่อได้"), _
                                                      MessageBoxIcon.Exclamation)
            xcmdOk.Enabled = False
            Exit Sub
        End If
        xcmdOk.Enabled = True


        For Each kdsDisplay In kdsDisplayList

            'Display only status Pay Cash Paid (1)
            If kdsDisplay.KDSHeader.KDSStatus = Data_KDSDisplay.KDSDisplayStatus.KDSDisplay_PayCashPaid Then
                For Each kdsDetail In kdsDisplay.KDSDetailList
                    ' Lines at either of these delivery steps are left out; all other steps are
                    ' listed if the detail status is NormalUse.
                    Select Case kdsDetail.KDSStep
                        Case Data_KDSDetail.KDSStepValue.Waiting_To_Send_Customer, Data_KDSDetail.KDSStepValue.Sent_To_Customer
                            'ไม่ต้องทำอะไรถ้าเป็น step นี้

                        Case Else
                            If kdsDetail.KDSStatus = Data_KDSDetail.KDSDetailStatus.NormalUse Then
                                'Display Data

                                strProductName = ""
                                ' For example, header "Set A" and product "Coke" give "Set
                                ' A-Coke"; with no header, only "Coke" is shown.
                                If kdsDetail.ProductHeaderName <> "" Then
                                    strProductName = kdsDetail.ProductHeaderName & "-" & kdsDetail.ProductName
                                Else
                                    strProductName = kdsDetail.ProductName
                                End If
                                strSubmitTime = Format(kdsDisplay.KDSHeader.SubmitOrderDateTime, clsUtilData.StringFormat_Time)

                                'Display KDSOrderNo
                                If kdsDetail.KDSOrderNo > 0 Then
                                    ' The number is left-padded with zeros to at least three
                                    ' digits: 7 becomes "007", while 1234 stays "1234". A value of
                                    ' zero or less shows as blank.
                                    strKDSOrderNo = kdsDetail.KDSOrderNo

                                    While Len(strKDSOrderNo) < 3
                                        strKDSOrderNo = "0" & strKDSOrderNo
                                    End While

                                Else
                                    strKDSOrderNo = ""
                                End If

                                ' The row is added to the list view and to orderForJumpList in the
                                ' same step; this keeps index i of one matching index i of the
                                ' other.
                                InsertOrderDataIntoListview(strProductName, kdsDetail.ProductAmount, strSubmitTime, strKDSOrderNo)
                                orderForJumpList.Add(frmKDSJumpToFirstOrder.KDSJumpOrder_Data.NewKDSJumpOrder(kdsDetail.OrderDetailID, kdsDetail.ProductID, kdsDetail.ProductName, kdsDetail.ProductAmount, kdsDetail.ProductSetType, kdsDetail.TableID, kdsDetail.DisplayTableName))
                            End If


                    End Select
                Next

            End If
        Next
    End Sub

    Private Sub xcmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdCancel.Click
        ' Closes the form without writing anything to the database.
        Me.Close()
    End Sub

    Private Sub xcmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdOk.Click

        Dim selectOrder As Boolean = False
        For i As Integer = 0 To lvwOrderDetail.Items.Count - 1
            If (lvwOrderDetail.Items.Item(i).Checked = True) Then
                selectOrder = True
                Exit For
            End If
        Next

        ' With nothing checked, the click does nothing and the form stays open.
        If selectOrder = False Then Exit Sub


        'Process update Jump Order To KDS in database
        Dim currentDateTime As DateTime = POSDBSQLFront.POSUtilSQL.GetServerCurrentDateTime(clsVariable.POSDBUtil, clsVariable.POSConn)
        ' The server time is read once, before the loop, so every history row written in this
        ' click carries the same timestamp.
        Dim currentDateString As String = pRoMiSeUtil.pRoMiSeUtil.FormatDateForMySQL(clsUtilData.POSCurrentDate)

        ' All updates and history inserts share this transaction, so either every checked order is
        ' moved and logged or none is.
        Dim transaction As MySqlTransaction = clsVariable.POSConn.BeginTransaction(Data.IsolationLevel.Serializable)

        Try

            For i As Integer = 0 To lvwOrderDetail.Items.Count - 1

                If (lvwOrderDetail.Items.Item(i).Checked = True) Then
                    Dim orderData As frmKDSJumpToFirstOrder.KDSJumpOrder_Data
                    ' This relies on orderForJumpList matching the list view row for row, as built
                    ' in InitialKDSOrderInListviewAndList.
                    orderData = orderForJumpList(i)

                    'Update Order In Table TransactionOrderForKDS
                    POSOrderProcessSQL.POSOrderProcessSQL.KDS_SetDisplayOrderInKDSToFirst(clsVariable.POSDBUtil, clsVariable.POSConn, transaction, _transDetail.TransactionID, _transDetail.ComputerID, _
                                                                                          orderData.OrderID, clsUtilData.POSShopID, currentDateString)

                    ' The source and destination fields both get the same transaction, order,
                    ' table and amount, because the order is not moved elsewhere. The action is
                    ' recorded with the LetAheadOrderInKDS mode and the caller's staff and reason.
                    POSDBSQLFront.POSManageTransactionHistory.InsertMoveOrderHistory(clsVariable.POSDBUtil, clsVariable.POSConn, transaction, _
                                                        _transDetail.TransactionID, _transDetail.ComputerID, orderData.OrderID, orderData.TableID, _
                                                        orderData.ProductID, orderData.ProductName, orderData.ProductAmount, 0, _
                                                        _transDetail.TransactionID, _transDetail.ComputerID, orderData.OrderID, orderData.TableID, orderData.ProductAmount, _
                                                         _jumpStaffID, clsUtilData.POSComputerID, currentDateTime, Data_TransactionHistoryHeader.TransactionMode.LetAheadOrderInKDS, _
                                                         _jumpReason)
                End If

            Next

            transaction.Commit()

        Catch ex As Exception
            ' Any failure rolls back every change made in this click. The full exception text is
            ' then shown and the form stays open, so the user can retry or cancel.
            transaction.Rollback()
            POSFrontAuthorizeAndMessage.MessageDialog(ex.ToString, "Error During Set Ordering For KDS", MessageBoxIcon.Exclamation)
            Exit Sub
        End Try


        Me.Close()

    End Sub

    Private Sub frmKDSJumpToFirstOrder_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The list is filled on Load rather than in the constructor, so a load error dialog
        ' appears as the form opens.
        InitialKDSOrderInListviewAndList()
    End Sub

    Private Sub SetControlPropertyInForm()
        SetTextInControl()
        SetFontInControl()

    End Sub
    Private Sub SetFontInControl()

    End Sub

    Private Sub SetTextInControl()
        lbHeader.Text = "ย้ายรายการใน KDS ไปยังรายการแรก"
        Me.xcmdOk.Text = POSLanguageFunction.GetLanguageText(9, 2, "OK")
        Me.xcmdCancel.Text = POSLanguageFunction.GetLanguageText(9, 3, "Cancel")

        chdOrderNo.Text = ""
        chdOrderName.Text = "รายการ"
        chdAmount.Text = "จำนวน"
        chdSubmitDateTime.Text = "เวลาที่สั่ง"
        xcmdRefreshData.Text = "Refresh"

        lblSelectOrder.Text = "เลือกรายการเพื่อเลื่อนรายการเป็นรายการแรกใน KDS"
        Me.Text = "ย้ายรายการใน KDS ไปยังรายการแรก"
    End Sub


    Private Sub xcmdRefreshData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdRefreshData.Click
        ' Reloads from the database, which shows the current KDS state and clears all check marks.
        InitialKDSOrderInListviewAndList()
    End Sub


End Class
