''' <summary>
''' Lets the cashier pick one of several promotions that match. The caller reads
''' SelectPromotionIndex, the row index in the table it passed, or -1 after Cancel.
''' </summary>
Friend Class frmSelectPromotion

    Private _dtPromotionDetail As DataTable
    Private _selectPromotionIndex As Integer = -1

    Public ReadOnly Property SelectPromotionIndex() As Integer
        Get
            Return _selectPromotionIndex
        End Get
    End Property

    Public Sub New(ByVal dtPromotionDetail As DataTable)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        _dtPromotionDetail = dtPromotionDetail
        LoadPromotionButton()
    End Sub

    ''' <summary>
    ''' One button per row, captioned with the promotion name and holding the row index in Tag.
    ''' </summary>
    Private Sub LoadPromotionButton()
        Dim i As Integer
        Dim cmdPromotion As Button
        For i = 0 To _dtPromotionDetail.Rows.Count - 1
            cmdPromotion = New Button
            cmdPromotion.Name = "cmdPromotion" & i
            cmdPromotion.Size = New Size(180, 60)
            If _dtPromotionDetail.Columns.Contains("PromotionPriceName") AndAlso Not IsDBNull(_dtPromotionDetail.Rows(i)("PromotionPriceName")) Then
                cmdPromotion.Text = CStr(_dtPromotionDetail.Rows(i)("PromotionPriceName"))
            Else
                cmdPromotion.Text = CStr(_dtPromotionDetail.Rows(i)("PriceGroupID"))
            End If
            cmdPromotion.Tag = i
            AddHandler cmdPromotion.Click, AddressOf cmdPromotion_Click
            pnlPromotion.Controls.Add(cmdPromotion)
        Next
    End Sub

    Private Sub cmdPromotion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        _selectPromotionIndex = CInt(CType(sender, Button).Tag)
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        _selectPromotionIndex = -1
        Me.DialogResult = DialogResult.Cancel
        Me.Close()
    End Sub

End Class
