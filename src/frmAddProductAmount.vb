''' <summary>
''' Asks the amount of one product. The caller reads ClickCancel and, when it is False,
''' ProductAmount, which is always above 0.
''' </summary>
Friend Class frmAddProductAmount

    Private clsVariable As ClassGlobalVariable
    Private _productID As Integer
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

        clsVariable = clsGlobalVariable
        _productID = productID
        lblHeader.Text = productName
    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        ' A blank, non-numeric or non-positive amount keeps the dialog open.
        If IsNumeric(txtAmount.Text) = False OrElse CDec(txtAmount.Text) <= 0 Then
            lblMessage.Text = "Please input an amount greater than 0."
            txtAmount.Select()
            Exit Sub
        End If
        _productAmount = CDec(txtAmount.Text)
        _clickCancel = False
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        _clickCancel = True
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
