Imports FrontUtil
''' <summary>
''' Asks the amount of one product. The caller reads ClickCancel and, when it is False,
''' ProductAmount, which is always above 0.
''' </summary>
Friend Class frmAddProductAmount

    Private _clickCancel As Boolean = True
    Private _productAmount As Decimal = 0

    Public ReadOnly Property ClickCancel() As Boolean
        Get
            Return _clickCancel
        End Get
    End Property

    Public ReadOnly Property ProductAmount() As Decimal
        Get
            Return _productAmount
        End Get
    End Property

    Public Sub New(ByVal clsGlobalVariable As ClassGlobalVariable, ByVal productName As String, ByVal productID As Integer)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        lblHeader.Text = productName
        lblAmount.Text = POSLanguageFunction.GetLanguageText(7, 3, "จำนวน")
        xcmdOk.Text = POSLanguageFunction.GetLanguageText(8, 1, "ตกลง")
        xcmdCancel.Text = POSLanguageFunction.GetLanguageText(8, 2, "ยกเลิก")
        Me.Text = POSLanguageFunction.GetLanguageText(5, 9, "จำนวนสินค้า")
    End Sub

    Private Sub xcmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdOk.Click
        ' A blank, non-numeric or non-positive amount keeps the dialog open.
        If IsNumeric(txtAmount.Text) = False OrElse CDec(txtAmount.Text) <= 0 Then
            POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog(POSLanguageFunction.GetLanguageText(7, 24, "จำนวนสินค้าต้องมากกว่า 0"), POSLanguageFunction.GetLanguageText(7, 21, "ไม่สามารถดำเนินการต่อได้"), MessageBoxIcon.Exclamation)
            txtAmount.Select()
            Exit Sub
        End If
        _productAmount = CDec(txtAmount.Text)
        _clickCancel = False
        Me.Close()
    End Sub

    Private Sub xcmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdCancel.Click
        Me.Close()
    End Sub

End Class
