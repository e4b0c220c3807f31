Imports FrontUtil
''' <summary>
''' Shows the sizes of a size product (its component products for the sale mode, active on the
''' current date) as buttons. The caller sets FromProductID and FromSaleMode before ShowDialog and
''' reads the Select fields after; SelectProductID stays -1 after Cancel.
''' </summary>
Friend Class frmAddProductSize
    Inherits frmSelectButton

    Private clsVariable As ClassGlobalVariable
    Private _dtProductSize As DataTable

    Public FromProductID As Integer
    Public FromSaleMode As Integer

    Public SelectProductID As Integer = -1
    Public SelectProductSetType As Integer
    Public SelectProductCode As String = ""
    Public SelectProductName As String = ""
    Public SelectProductNameForDisplayDevice As String = ""
    Public SelectProductVATType As Integer
    Public SelectProductDurationTime As Integer
    Public SelectProductHasServiceCharge As Integer
    Public SelectProductPrinterID As String = "0"
    Public SelectIsOutOfStock As Integer
    Public SelectProductEnableExpireTime As POSTypeClass.ProductEnableExpireForAdd_Data

    Public Sub New(ByVal clsGlobalVariable As ClassGlobalVariable)
        clsVariable = clsGlobalVariable
        lblHeader.Text = POSLanguageFunction.GetLanguageText(6, 22, "เลือกขนาดของสินค้า")
        Me.Text = lblHeader.Text
    End Sub

    ''' <summary>
    ''' One button per size, with the sale-mode name.
    ''' </summary>
    Private Sub frmAddProductSize_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A sale mode without its own sizes falls back to the normal sale mode 1.
        _dtProductSize = POSOrderMySQL.ListProductSize(clsVariable.POSDBUtil, clsVariable.POSConn, FromProductID, FromSaleMode, clsUtilData.POSCurrentDate)
        If _dtProductSize.Rows.Count = 0 And FromSaleMode <> 1 Then
            _dtProductSize = POSOrderMySQL.ListProductSize(clsVariable.POSDBUtil, clsVariable.POSConn, FromProductID, 1, clsUtilData.POSCurrentDate)
        End If
        SetProductNameBySaleModeForAddProductSizeAndFlexible(_dtProductSize, FromSaleMode)
        Dim i As Integer
        For i = 0 To _dtProductSize.Rows.Count - 1
            AddSelectButton(CStr(_dtProductSize.Rows(i)("ProductName")))
        Next
    End Sub

    ''' <summary>
    ''' The size clicked fills the Select fields; after Cancel they keep their starting values.
    ''' </summary>
    Private Sub frmAddProductSize_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        If _selectIndex = -1 Then Exit Sub
        Dim rSize As DataRow = _dtProductSize.Rows(_selectIndex)
        SelectProductID = CInt(rSize("ProductID"))
        SelectProductSetType = CInt(rSize("ProductSet"))
        SelectProductCode = CStr(rSize("ProductCode"))
        SelectProductName = CStr(rSize("ProductOriginalName"))
        SelectProductNameForDisplayDevice = CStr(rSize("ProductOriginalName"))
        SelectProductVATType = CInt(rSize("VATType"))
        If Not IsDBNull(rSize("DurationTime")) Then SelectProductDurationTime = CInt(rSize("DurationTime"))
        SelectProductHasServiceCharge = CInt(rSize("HasServiceCharge"))
        If Not IsDBNull(rSize("PrinterID")) Then SelectProductPrinterID = CStr(rSize("PrinterID"))
        SelectIsOutOfStock = CInt(rSize("IsOutOfStock"))
        SelectProductEnableExpireTime = POSTypeClass.ProductEnableExpireForAdd_Data.NewProductEnableExpireTime(rSize)
    End Sub

End Class
