''' <summary>
''' Asks the new amount of an order line, or its new price when isChangePrice is set, starting from
''' the current value. The caller reads ClickCancel and, when it is False, ChangeValue. An amount
''' must be above 0; a price may be 0.
''' </summary>
Friend Class frmChangeProductAmount

    Private clsVariable As ClassGlobalVariable
    Private _isChangePrice As Boolean
    Private _clickCancel As Boolean = True
    Private _changeValue As Decimal

    Public ReadOnly Property ClickCancel() As Boolean
        Get
            Return _clickCancel
        End Get
    End Property

    Public ReadOnly Property ChangeValue() As Decimal
        Get
            Return _changeValue
        End Get
    End Property

    Public Sub New(ByVal clsGlobalVariable As ClassGlobalVariable, ByVal productName As String, ByVal isChangePrice As Boolean, ByVal currentValue As Decimal)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        clsVariable = clsGlobalVariable
        _isChangePrice = isChangePrice
        _changeValue = currentValue
        lblHeader.Text = productName
        If isChangePrice = True Then
            lblAmount.Text = "Price"
            txtAmount.Text = Format(currentValue, FrontUtil.clsUtilData.StringFormat_Price)
        Else
            lblAmount.Text = "Amount"
            txtAmount.Text = Format(currentValue, FrontUtil.clsUtilData.StringFormat_Amount)
        End If
    End Sub

    Private Sub cmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        ' An invalid value keeps the dialog open.
        If IsNumeric(txtAmount.Text) = False OrElse CDec(txtAmount.Text) < 0 OrElse (_isChangePrice = False And CDec(txtAmount.Text) = 0) Then
            lblMessage.Text = "Please input a valid value."
            txtAmount.Select()
            Exit Sub
        End If
        _changeValue = CDec(txtAmount.Text)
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
