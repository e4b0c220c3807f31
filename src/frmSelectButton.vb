Imports FrontUtil
''' <summary>
''' The dialog that frmAddProductSize, frmProductAmountButton and frmSelectPromotion show: one
''' button per choice, added in order with AddSelectButton, and a cancel button. After it closes,
''' _selectIndex is the position of the button clicked, or -1 when none was.
''' </summary>
Friend Class frmSelectButton

    Protected _selectIndex As Integer = -1

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        xcmdCancel.Text = POSLanguageFunction.GetLanguageText(8, 2, "ยกเลิก")
    End Sub

    ''' <summary>
    ''' Adds a button drawn as the cancel button; clicking it closes the dialog with its position.
    ''' </summary>
    Protected Sub AddSelectButton(ByVal buttonText As String)
        Dim xcmdSelect As New MyXPButton.MyXPButton
        xcmdSelect.Name = "xcmdSelect" & pnlSelectButton.Controls.Count
        xcmdSelect.BtnStyle = xcmdCancel.BtnStyle
        xcmdSelect.ButtonColorA = xcmdCancel.ButtonColorA
        xcmdSelect.ButtonColorB = xcmdCancel.ButtonColorB
        xcmdSelect.Font = xcmdCancel.Font
        xcmdSelect.ForeColor = xcmdCancel.ForeColor
        xcmdSelect.Size = New Size(180, 60)
        xcmdSelect.Text = buttonText
        AddHandler xcmdSelect.Click, AddressOf xcmdSelect_Click
        pnlSelectButton.Controls.Add(xcmdSelect)
    End Sub

    Private Sub xcmdSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _selectIndex = pnlSelectButton.Controls.IndexOf(CType(sender, Control))
        Me.Close()
    End Sub

    Private Sub xcmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdCancel.Click
        Me.Close()
    End Sub

End Class
