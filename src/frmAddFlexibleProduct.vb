' Lets the user choose products for one flexible product and then hands the results back to the
' caller. The constructor builds the designer controls and scales the form and its containers to
' the screen resolution. It then stores the product, transaction and mode values it is given,
' shows the product name in the header and fills in any existing comment. Read-only properties
' return the trimmed comment, the cancel flag and the lists of orders to add, update or delete.
Imports POSTypeClass.Flexible_Constant
Imports POSTypeClass.User_MessageConstant
Imports pRoMiSeProgramProperty
Imports POSMySQL.OrderProcessSQL.OrderProductByFlexible

Partial Class frmAddFlexibleProduct
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Designer components are released only during an explicit dispose, and only when a
        ' container was actually created.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base form's dispose must run on both the disposing and finalizing paths, whether or
        ' not components was Nothing.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents lblAmountLeft As System.Windows.Forms.Label
    Friend WithEvents chdProductName As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdAmount As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvwAddProduct As System.Windows.Forms.ListView
    Friend WithEvents pnlFlexibleProduct As System.Windows.Forms.Panel
    Friend WithEvents txtAmountLeft As System.Windows.Forms.TextBox
    Friend WithEvents lblFlexibleProductGroup As System.Windows.Forms.Label
    Friend WithEvents chdGroup As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblFlexProductComment As System.Windows.Forms.Label
    Friend WithEvents txtFlexProductComment As System.Windows.Forms.TextBox
    Friend WithEvents chdOrderStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdPrice As System.Windows.Forms.ColumnHeader
    Friend WithEvents imglstOrderStatus As System.Windows.Forms.ImageList
    Friend WithEvents ttpFlexProduct As System.Windows.Forms.ToolTip
    Friend WithEvents grbDisplayOrder As System.Windows.Forms.GroupBox
    Friend WithEvents lblInputAmount As System.Windows.Forms.Label
    Friend WithEvents txtInputAmount As System.Windows.Forms.TextBox
    Private WithEvents xcmdNextGroup As MyXPButton.MyXPButton
    Private WithEvents xcmdPreviousGroup As MyXPButton.MyXPButton
    Private WithEvents xcmdDeleteProduct As MyXPButton.MyXPButton
    Friend WithEvents xcmdAddFlexibleProduct As MyXPButton.MyXPButton
    Friend WithEvents xcmdCancel As MyXPButton.MyXPButton
    Private WithEvents xcmdPreviousProduct As MyXPButton.MyXPButton

    ''' <summary>
    ''' The constructor sets the fields from here down to _addFlexibleType; nothing in this file
    ''' assigns _clickCancel.
    ''' </summary>
    Private _flexProductID As Integer
    Private _flexProductType As Integer
    Private _transDetail As POSTypeClass.Data_TransactionDetail
    Private _updateOrderDetailID As Integer
    Private _addSaleMode As Integer
    Private _addProductAmount As Decimal
    Private _addFlexibleType As FlexibleAddProductType
    Private _clickCancel As Boolean

    ''' <summary>
    ''' This is the base layout size, which the constructor scales to the current screen resolution.
    ''' </summary>
    Private Const FORM_WIDTH As Integer = 1024
    Private Const FORM_HEIGHT As Integer = 728

    Private Const NUMBERBUTTON_OF_PRODUCTNAME As Integer = 68

    Private Const NUMBERBUTTON_OF_SETGROUP As Integer = 5

    ''' <summary>
    ''' These are distinct one-based position indices, 1 through 6, for the values kept for each
    ''' product entry.
    ''' </summary>
    Private Const POSITION_PRODUCTNAME As Integer = 1
    Private Const POSITION_AMOUNT As Integer = 2
    Private Const POSITION_ADDITIONALPRICE As Integer = 3
    Private Const POSITION_GROUPNO As Integer = 4
    Private Const POSITION_INDEXINLIST As Integer = 5
    Private Const POSITION_ISCOMMENT As Integer = 6

    Private DefaultButtonColorA As Color = Color.White

    Private currentFlexibleSetIndex As Integer
    Private totalAddAmountProductLeft As Integer
    Private dtProductInFlexibleSet As DataTable

    Private groupOfFlexibleSetList As List(Of GroupOfFlexible_Data)
    Private orderForFlexibleProductList As List(Of FlexibleOrder_Data)
    Private deleteFlexOrderList As List(Of DeleteFlexibleOrder_Data)

    Private clsVariable As ClassGlobalVariable

    ''' <summary>
    ''' The comment is trimmed on every read, so "  no onion " becomes "no onion" and an all-blank
    ''' comment becomes an empty string.
    ''' </summary>
    Public ReadOnly Property OrderComment() As String
        Get
            Return Trim(txtFlexProductComment.Text)
        End Get
    End Property

    ''' <summary>
    ''' This stays False, the Boolean default, unless other code sets _clickCancel.
    ''' </summary>
    Public ReadOnly Property ClickCancel() As Boolean
        Get
            Return _clickCancel
        End Get
    End Property

    ''' <summary>
    ''' It returns the list object itself, not a copy, so changes the caller makes are visible to
    ''' the form. It is Nothing if the list was never created, because the constructor does not
    ''' create it.
    ''' </summary>
    Public ReadOnly Property AddOrUpdateFlexibleProductList() As List(Of FlexibleOrder_Data)
        Get
            Return orderForFlexibleProductList
        End Get
    End Property

    ''' <summary>
    ''' Like the add/update list, this shares the form's own list reference and is Nothing until
    ''' something assigns it.
    ''' </summary>
    Public ReadOnly Property DeleteFlexibleOrderList() As List(Of DeleteFlexibleOrder_Data)
        Get
            Return deleteFlexOrderList
        End Get
    End Property

    Public Sub New(ByVal clsGlobalVariable As ClassGlobalVariable, ByVal flexProductID As Integer, ByVal flexProductType As Integer, ByVal flexProductName As String, ByVal addSaleMode As Integer, ByVal addAmount As Integer, ByVal addFlexType As FlexibleAddProductType, ByVal transDetail As POSTypeClass.Data_TransactionDetail, ByVal updateOrderDetailID As Integer, ByVal orderComment As String)


        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Controls exist only after InitializeComponent, so any step that sets control properties
        ' must come after it.
        SetControlPropertyInForm()

        clsVariable = clsGlobalVariable

        ' Scales the 1024 by 728 design size to the screen, so the form keeps its proportions at
        ' other resolutions.
        Me.Size = clsAdjustFormAndControl.AdjustForm.AdjustSizeByScreenResolution(New Size(FORM_WIDTH, FORM_HEIGHT))

        clsAdjustFormAndControl.AdjustForm.AdjustControlByScreenResolution(Me)

        ' The group box, the panel and the list view's columns each get their own adjustment call,
        ' separate from the form-level one.
        clsAdjustFormAndControl.AdjustForm.AdjustControlByScreenResolution(grbDisplayOrder)
        clsAdjustFormAndControl.AdjustForm.AdjustControlByScreenResolution(pnlFlexibleProduct)
        clsAdjustFormAndControl.AdjustForm.AdjustColumnInListviewByScreenResolution(lvwAddProduct)


        _transDetail = transDetail
        _updateOrderDetailID = updateOrderDetailID

        _flexProductID = flexProductID
        _flexProductType = flexProductType

        _addFlexibleType = addFlexType
        ' The Integer argument widens to Decimal without loss, so an addAmount of 3 is stored as
        ' 3D.
        _addProductAmount = addAmount
        _addSaleMode = addSaleMode
        lblHeader.Text = flexProductName
        ' When editing an existing order, its comment is prefilled, so OrderComment returns it
        ' trimmed even if the user never touches the box.
        txtFlexProductComment.Text = orderComment
    End Sub

End Class
