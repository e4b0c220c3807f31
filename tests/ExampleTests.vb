''' <summary>J1, J3 and J9 as the example joins them: products found by code, added, and the transaction refreshed.</summary>
<Collection("Database")>
Public Class ExampleTests
    ''' <summary>
    ''' Shared test database handed in by the "Database" collection fixture; the FrontEnd built
    ''' below opens its own session on it, so rows written here persist for later tests in the
    ''' collection.
    ''' </summary>
    Private ReadOnly db As TestDatabase

    Public Sub New(ByVal database As TestDatabase)
        db = database
    End Sub

    <Fact>
    Public Sub AddsTwoProductsAndRefreshesTheTotal()
        Dim fe As New FrontEnd(db)
        fe.Add("C001")
        fe.Add("T002")
        Dim resultText As String = ""
        ' An unknown code is refused with False and a message and adds no order, so the refresh
        ' below still sees only the two lines.
        Assert.False(fe.Session.AddProductByCode(fe.OrderModule, "NOPE", 1, fe.Trans, resultText))
        Assert.Equal("No product found for code NOPE", resultText)
        Assert.True(fe.OrderModule.RefreshTransactionOrderAndDiscountDetail(fe.Trans))
        Assert.Equal(2, fe.Trans.OrderList.Count)
        Assert.Equal({50D, 35.5D}, fe.Trans.OrderList.Select(Function(o) o.fPricePerUnit))
        Assert.Equal({50D, 35.5D}, fe.Trans.OrderList.Select(Function(o) o.fTotalPrice))
        Assert.Equal(85.5D, fe.Trans.TransactionSummary.fGrandTotalPrice)
        Assert.Equal(5.5935D, fe.Trans.TransactionSummary.TransactionProductVAT.fPriceIncludeVAT)
        ' Each added product is stored as its own OrderDetailFront row of this transaction,
        ' matching the two entries of OrderList.
        Assert.Equal(2, fe.Rows("SELECT * FROM OrderDetailFront WHERE TransactionID = " & fe.Trans.TransactionID).Rows.Count)
    End Sub
End Class
