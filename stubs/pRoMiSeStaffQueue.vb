' Small working replacement for the maker's pRoMiSeStaffQueue library: the working queue of the staff
' (spa / service staff taken in turn) kept in the local database, table StaffWorkingQueue: one row per
' shop, sale date and staff member with the staff member's QueueNo, the PreviousQueueNo held before the
' order that moved it, and that order (TransactionID, ComputerID, OrderDetailID).
Imports MySql.Data.MySqlClient
Imports POSMySQL

Namespace pRoMiSeStaffQueue

    Public Class clsStaffQueue

        ''' <summary>
        ''' When an order that took a staff member from the queue is deleted, puts that staff member
        ''' back at the queue place held before the order. Runs inside the caller's transaction.
        ''' </summary>
        Public Shared Sub SetCurrentStaffWorkingQueueToPrevious(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, _
                                                                ByVal transID As Integer, ByVal transComID As Integer, ByVal orderID As Integer, _
                                                                ByVal shopID As Integer, ByVal saleDate As Date)
            Dim args As New SqlArgs
            SqlRun.Execute(objCnn, objTrans, "Update StaffWorkingQueue Set QueueNo = PreviousQueueNo, TransactionID = 0, ComputerID = 0, OrderDetailID = 0, " & _
                           "UpdateDateTime = NOW() Where ShopID = " & args.Add(shopID) & " AND SaleDate = " & args.Add(saleDate.Date) & " AND TransactionID = " & _
                           args.Add(transID) & " AND ComputerID = " & args.Add(transComID) & " AND OrderDetailID = " & args.Add(orderID), args)
        End Sub

    End Class

End Namespace
