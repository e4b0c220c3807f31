''' <summary>
''' Shows one button per amount set for the product in FrontProductionProductAmountButton. The
''' caller reads SelectAddAmount, the amount picked, or 0 after Cancel.
''' </summary>
Friend Class frmProductAmountButton

    Private clsVariable As ClassGlobalVariable
    Private _dtAmountButton As DataTable
    Private _selectAddAmount As Decimal = 0

    Public ReadOnly Property SelectAddAmount() As Decimal
        Get
            Return _selectAddAmount
        End Get
    End Property

    ''' <summary>
    ''' dtAmountButton holds the product's rows ordered by ProductAmount.
    ''' </summary>
    Public Sub New(ByVal clsGlobalVariable As ClassGlobalVariable, ByVal dtAmountButton As DataTable)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        clsVariable = clsGlobalVariable
        _dtAmountButton = dtAmountButton
        LoadAmountButton()
    End Sub

    Private Sub LoadAmountButton()
        Dim i As Integer
        Dim cmdAmount As Button
        For i = 0 To _dtAmountButton.Rows.Count - 1
            cmdAmount = New Button
            cmdAmount.Name = "cmdAmount" & i
            cmdAmount.Size = New Size(120, 60)
            cmdAmount.Font = New Font("Arial", 14.0!)
            cmdAmount.Text = Format(CDec(_dtAmountButton.Rows(i)("ProductAmount")), FrontUtil.clsUtilData.StringFormat_Amount)
            cmdAmount.Tag = CDec(_dtAmountButton.Rows(i)("ProductAmount"))
            AddHandler cmdAmount.Click, AddressOf cmdAmount_Click
            pnlAmountButton.Controls.Add(cmdAmount)
        Next
    End Sub

    Private Sub cmdAmount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _selectAddAmount = CDec(CType(sender, Button).Tag)
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        _selectAddAmount = 0
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
