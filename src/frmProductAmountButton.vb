Imports FrontUtil
''' <summary>
''' Shows one button per amount set for the product in FrontProductionProductAmountButton. The
''' caller reads SelectAddAmount, the amount picked, or 0 after Cancel.
''' </summary>
Friend Class frmProductAmountButton
    Inherits frmSelectButton

    Private _dtAmountButton As DataTable

    Public ReadOnly Property SelectAddAmount() As Decimal
        Get
            If _selectIndex = -1 Then Return 0
            Return CDec(_dtAmountButton.Rows(_selectIndex)("ProductAmount"))
        End Get
    End Property

    ''' <summary>
    ''' dtAmountButton holds the product's rows ordered by ProductAmount.
    ''' </summary>
    Public Sub New(ByVal clsGlobalVariable As ClassGlobalVariable, ByVal dtAmountButton As DataTable)
        lblHeader.Text = POSLanguageFunction.GetLanguageText(8, 26, "กรุณาใส่จำนวนที่ต้องการด้วย")
        Me.Text = lblHeader.Text
        _dtAmountButton = dtAmountButton
        Dim i As Integer
        For i = 0 To _dtAmountButton.Rows.Count - 1
            AddSelectButton(Format(CDec(_dtAmountButton.Rows(i)("ProductAmount")), clsUtilData.StringFormat_Amount))
        Next
    End Sub

End Class
