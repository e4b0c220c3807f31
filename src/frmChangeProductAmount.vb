Imports FrontUtil
''' <summary>
''' Asks the new amount of an order line, starting from its current amount. The caller reads
''' ClickCancel and, when it is False, ChangeValue, which is always above 0. Both callers pass
''' isChangePrice False, so the form changes amounts only.
''' </summary>
Friend Class frmChangeProductAmount
    Inherits frmAddProductAmount

    Public ReadOnly Property ChangeValue() As Decimal
        Get
            Return ProductAmount
        End Get
    End Property

    Public Sub New(ByVal clsGlobalVariable As ClassGlobalVariable, ByVal productName As String, ByVal isChangePrice As Boolean, ByVal currentValue As Decimal)
        MyBase.New(clsGlobalVariable, productName, 0)
        txtAmount.Text = Format(currentValue, clsUtilData.StringFormat_Amount)
        Me.Text = POSLanguageFunction.GetLanguageText(6, 14, "แก้ไขจำนวนสินค้า")
    End Sub

End Class
