Imports POSTypeClass
Imports POSAuthorizeAndMessageModule

''' <summary>J25-J27: the discount dialogs, answered by clicking their buttons.</summary>
<Collection("Database")>
Public Class DiscountDialogJobsTests
    Private ReadOnly db As TestDatabase

    Public Sub New(ByVal database As TestDatabase)
        db = database
    End Sub

    ''' <summary>Clicks a button and answers the message that the click shows, giving back its text.</summary>
    Private Shared Function ClickAndReadMessage(ByVal button As Button) As String
        Dim message As String = Nothing
        Dialogs.Answer(Of FormMessageDialog)(Sub(m)
                                                 message = m.lblMessage.Text
                                                 m.cmdOK.PerformClick()
                                             End Sub)
        button.PerformClick()
        Return message
    End Function

    Private Shared Function OtherDiscountRows(ByVal fe As FrontEnd) As DataTable
        Return fe.Rows("SELECT OrderDetailID, DiscountPrice FROM OrderDiscountDetailFront WHERE TypeID = 6 AND TransactionID = " & fe.Trans.TransactionID & " ORDER BY OrderDetailID")
    End Function

    <Fact>
    Public Sub OtherDiscountByPercentIsAppliedAfterATooLargePercent()
        Dim fe As New FrontEnd(db)
        fe.Add("C001")
        fe.Add("T002")
        Dim shownTotal As String = ""
        Dim message As String = ""
        Dim resultText As String = ""
        Dialogs.Answer(Of frmOtherDiscount)(
            Sub(f)
                shownTotal = f.lblSalePrice.Text
                f.cmdOtherPercentDiscount.PerformClick()
                f.txtOtherPercentDiscount.Text = "150"
                message = ClickAndReadMessage(f.cmdAddOtherDiscount)
                f.txtOtherPercentDiscount.Text = "10"
                f.cmdAddOtherDiscount.PerformClick()
                f.cmdCancel.PerformClick()
            End Sub)
        Dim trans As Data_TransactionDetail = fe.Trans
        Assert.True(fe.OrderModule.DiscountDialog(DiscountType.Other, 1, trans, resultText), resultText)
        Assert.Equal("85.50", shownTotal)
        Assert.Contains("100", message)
        ' Each line's discount is rounded to whole baht: 5 on 50 and 4 on 35.50.
        Assert.Equal(10D, trans.TransactionDiscountDetail.OtherPercentDiscount)
        Assert.Equal(76.5D, trans.TransactionSummary.fGrandTotalPrice)
        Dim rows As DataTable = OtherDiscountRows(fe)
        Assert.Equal(2, rows.Rows.Count)
        Assert.Equal(5D, CDec(rows.Rows(0)("DiscountPrice")))
        Assert.Equal(4D, CDec(rows.Rows(1)("DiscountPrice")))
        Assert.Equal(10D, CDec(fe.Rows("SELECT OtherPercentDiscount FROM OrderTransactionFront WHERE TransactionID = " & trans.TransactionID).Rows(0)(0)))
    End Sub

    <Fact>
    Public Sub OtherDiscountByAmountIsShownAgainAndCleared()
        Dim fe As New FrontEnd(db)
        fe.Add("C001")
        fe.Add("T002")
        Dim resultText As String = ""
        Dim trans As Data_TransactionDetail = fe.Trans
        Dialogs.Answer(Of frmOtherDiscount)(
            Sub(f)
                f.cmdOtherAmountDiscount.PerformClick()
                f.txtOtherAmountDiscount.Text = "20"
                f.cmdAddOtherDiscount.PerformClick()
                f.cmdCancel.PerformClick()
            End Sub)
        Assert.True(fe.OrderModule.DiscountDialog(DiscountType.Other, 1, trans, resultText), resultText)
        Assert.Equal(20D, trans.TransactionDiscountDetail.OtherAmountDiscount)
        Assert.Equal(65.5D, trans.TransactionSummary.fGrandTotalPrice)
        Assert.Equal(20D, OtherDiscountRows(fe).AsEnumerable().Sum(Function(r) CDec(r("DiscountPrice"))))

        Dim shownAmount As String = ""
        Dim shownTotal As String = ""
        Dialogs.Answer(Of frmOtherDiscount)(
            Sub(f)
                shownAmount = f.txtOtherAmountDiscount.Text
                f.cmdClearDiscount.PerformClick()
                shownTotal = f.lblSalePrice.Text
                f.cmdCancel.PerformClick()
            End Sub)
        Assert.True(fe.OrderModule.DiscountDialog(DiscountType.Other, 1, trans, resultText), resultText)
        Assert.Equal("20", shownAmount)
        Assert.Equal("85.50", shownTotal)
        Assert.Equal(0D, trans.TransactionDiscountDetail.OtherAmountDiscount)
        Assert.Equal(85.5D, trans.TransactionSummary.fGrandTotalPrice)
        Assert.Equal(0, OtherDiscountRows(fe).Rows.Count)
        Assert.Equal(0D, CDec(fe.Rows("SELECT OtherAmountDiscount FROM OrderTransactionFront WHERE TransactionID = " & trans.TransactionID).Rows(0)(0)))
    End Sub
End Class
