Imports System.Configuration
Imports POSTypeClass

''' <summary>
''' Usage: OrderExample.exe CODE [CODE ...]. Opens a transaction, adds one of each product code,
''' refreshes the transaction and prints its order lines and summary.
''' </summary>
Module Program
    Function Main(ByVal args As String()) As Integer
        ' Each setting is read and converted with CInt, so a missing or non-numeric ShopID,
        ' ComputerID, StaffID or SaleMode throws before any product is added.
        Dim settings = ConfigurationManager.AppSettings
        Dim session As New FrontEndSession(settings("POSConnection"), CInt(settings("ShopID")), CInt(settings("ComputerID")), CInt(settings("StaffID")))
        Dim transDetail As Data_TransactionDetail = session.OpenTransaction(CInt(settings("SaleMode")))
        Dim orderModule As New POSManageOrderModule.POSManageOrderModule(session.DBUtil, session.Conn)
        Dim resultText As String = ""
        Dim exitCode As Integer = 0

        ' Each code is added with amount 1. A failure prints its message and sets the exit code to
        ' 1 but does not stop the remaining codes.
        For Each productCode As String In args
            If session.AddProductByCode(orderModule, productCode, 1, transDetail, resultText) = False Then
                Console.WriteLine(resultText)
                exitCode = 1
            End If
        Next

        ' The order list and summary printed below are read only after this refresh.
        orderModule.RefreshTransactionOrderAndDiscountDetail(transDetail)
        Console.WriteLine("Transaction " & transDetail.TransactionID & ":" & transDetail.ComputerID)
        For Each order As Data_OrderDetail In transDetail.OrderList
            ' The columns are padded to fixed widths. For example, an amount of 2 prints as 2, and
            ' a unit price of 35.5 prints as 35.50.
            Console.WriteLine(String.Format("  {0,-10} {1,-30} {2,6:0.##} x {3,10:0.00} = {4,10:0.00}", order.szProductCode, order.szProductName, order.fAmount, order.fPricePerUnit, order.fTotalPrice))
        Next
        Console.WriteLine(String.Format("Total {0:0.00}  VAT {1:0.00}", transDetail.TransactionSummary.fGrandTotalPrice, transDetail.TransactionSummary.TransactionProductVAT.fPriceIncludeVAT + transDetail.TransactionSummary.TransactionProductVAT.fPriceExcludeVAT))
        ' This closes the connection that the order module shares with the session.
        session.Conn.Close()
        Return exitCode
    End Function
End Module
