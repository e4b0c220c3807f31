Imports MySql.Data.MySqlClient

''' <summary>
''' Shows the sizes of a size product (its component products for the sale mode, active on the
''' current date) as buttons. The caller sets FromProductID and FromSaleMode before ShowDialog and
''' reads the Select fields after; SelectProductID stays -1 after Cancel.
''' </summary>
Friend Class frmAddProductSize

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

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        clsVariable = clsGlobalVariable
    End Sub

    Private Sub frmAddProductSize_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A sale mode without its own sizes falls back to the normal sale mode 1.
        _dtProductSize = GetProductSize(FromProductID, FromSaleMode)
        If _dtProductSize.Rows.Count = 0 And FromSaleMode <> 1 Then
            _dtProductSize = GetProductSize(FromProductID, 1)
        End If
        SetProductNameBySaleModeForAddProductSizeAndFlexible(_dtProductSize, FromSaleMode)
        LoadSizeButton()
    End Sub

    Private Function GetProductSize(ByVal productID As Integer, ByVal saleMode As Integer) As DataTable
        Dim strSQL As String = "Select p.* From Products p, PComponentGroup pcg, ProductComponent pc " & _
                               "Where pcg.ProductID = @productID AND pcg.SaleMode = @saleMode AND pcg.StartDate <= @saleDate " & _
                               "AND (pcg.EndDate IS NULL OR pcg.EndDate >= @saleDate) AND pc.PGroupID = pcg.PGroupID " & _
                               "AND pc.ProductID = pcg.ProductID AND pc.SaleMode = pcg.SaleMode AND p.ProductID = pc.MaterialID " & _
                               "AND p.Deleted = 0 Order by pc.PComponentID"
        Dim dtResult As New DataTable
        Using cmd As New MySqlCommand(strSQL, clsVariable.POSConn)
            cmd.Parameters.AddWithValue("@productID", productID)
            cmd.Parameters.AddWithValue("@saleMode", saleMode)
            cmd.Parameters.AddWithValue("@saleDate", FrontUtil.clsUtilData.POSCurrentDate.Date)
            Using adapter As New MySqlDataAdapter(cmd)
                adapter.Fill(dtResult)
            End Using
        End Using
        Return dtResult
    End Function

    ''' <summary>
    ''' One button per size with the sale-mode name, holding the row index in Tag.
    ''' </summary>
    Private Sub LoadSizeButton()
        Dim i As Integer
        Dim cmdSize As Button
        For i = 0 To _dtProductSize.Rows.Count - 1
            cmdSize = New Button
            cmdSize.Name = "cmdSize" & i
            cmdSize.Size = New Size(180, 60)
            cmdSize.Text = CStr(_dtProductSize.Rows(i)("ProductName"))
            cmdSize.Tag = i
            AddHandler cmdSize.Click, AddressOf cmdSize_Click
            pnlProductSize.Controls.Add(cmdSize)
        Next
    End Sub

    Private Sub cmdSize_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim rSize As DataRow = _dtProductSize.Rows(CInt(CType(sender, Button).Tag))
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
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        SelectProductID = -1
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
