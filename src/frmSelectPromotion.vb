Imports FrontUtil
''' <summary>
''' Lets the cashier pick one of several promotions that match. The caller reads
''' SelectPromotionIndex, the row index in the table it passed, or -1 after Cancel.
''' </summary>
Friend Class frmSelectPromotion
    Inherits frmSelectButton

    Public ReadOnly Property SelectPromotionIndex() As Integer
        Get
            Return _selectIndex
        End Get
    End Property

    ''' <summary>
    ''' One button per row, captioned with the promotion name, or the price group ID where the
    ''' table has no name.
    ''' </summary>
    Public Sub New(ByVal dtPromotionDetail As DataTable)
        lblHeader.Text = POSLanguageFunction.GetLanguageText(14, 37, "เลือกโปรโมชั่น")
        Me.Text = lblHeader.Text
        Dim i As Integer
        For i = 0 To dtPromotionDetail.Rows.Count - 1
            If dtPromotionDetail.Columns.Contains("PromotionPriceName") AndAlso Not IsDBNull(dtPromotionDetail.Rows(i)("PromotionPriceName")) Then
                AddSelectButton(CStr(dtPromotionDetail.Rows(i)("PromotionPriceName")))
            Else
                AddSelectButton(CStr(dtPromotionDetail.Rows(i)("PriceGroupID")))
            End If
        Next
    End Sub

End Class
