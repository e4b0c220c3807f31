' Small working replacement for the maker's staff/room time-slot library POSBitSlot (class BitSlotControl): it
' deletes the time slots that spa staff and rooms hold for order lines (table StaffSubRoomProductTimeSlot) and the
' temporary room/staff use rows of a transaction (table RoomStaffUseTemp), on the caller's connection.
Imports MySql.Data.MySqlClient
Imports POSMySQL

Namespace POSBitSlot
    Public Class BitSlotControl

        ''' <summary>
        ''' Deletes the staff/room time slots held by these order lines of the transaction, inside objTrans.
        ''' rangeInHour and minuteInRange give the slot size of the shop; the rows are deleted whole.
        ''' </summary>
        Public Shared Sub DeleteStaffSubRoomProductTimeSlot(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction,
                                                           ByVal transID As Integer, ByVal transComID As Integer, ByVal orderDetailID() As Integer,
                                                           ByVal rangeInHour As Integer, ByVal minuteInRange As Integer)
            If orderDetailID Is Nothing OrElse orderDetailID.Length = 0 Then Exit Sub
            Dim args As New SqlArgs
            SqlRun.Execute(objCnn, objTrans, "DELETE FROM StaffSubRoomProductTimeSlot WHERE TransactionID = " & args.Add(transID) & " AND ComputerID = " & args.Add(transComID) &
                           " AND OrderDetailID IN " & args.AddList(orderDetailID), args)
        End Sub

        ''' <summary>Deletes the temporary room/staff use rows of the transaction.</summary>
        Public Shared Sub DeleteRoomStaffUseTemp(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer)
            Dim args As New SqlArgs
            SqlRun.Execute(objCnn, Nothing, "DELETE FROM RoomStaffUseTemp WHERE TransactionID = " & args.Add(transID) & " AND ComputerID = " & args.Add(transComID), args)
        End Sub

    End Class
End Namespace
