' Small working replacement for the maker's staff/room time-slot library POSBitSlot (class BitSlotControl): it
' deletes the time slots that spa staff and rooms hold for order lines (table StaffSubRoomProductTimeSlot) and the
' temporary room/staff use rows of a transaction (table RoomStaffUseTemp), on the caller's connection.
Imports MySql.Data.MySqlClient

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
            Using cmd As New MySqlCommand()
                cmd.Connection = objCnn
                cmd.Transaction = objTrans
                Dim names As New List(Of String)
                For i As Integer = 0 To orderDetailID.Length - 1
                    names.Add("@OrderDetailID" & i)
                    cmd.Parameters.AddWithValue("@OrderDetailID" & i, orderDetailID(i))
                Next
                cmd.CommandText = "DELETE FROM StaffSubRoomProductTimeSlot WHERE TransactionID = @TransactionID AND ComputerID = @ComputerID" &
                                  " AND OrderDetailID IN (" & String.Join(", ", names) & ")"
                cmd.Parameters.AddWithValue("@TransactionID", transID)
                cmd.Parameters.AddWithValue("@ComputerID", transComID)
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        ''' <summary>Deletes the temporary room/staff use rows of the transaction.</summary>
        Public Shared Sub DeleteRoomStaffUseTemp(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer)
            Using cmd As New MySqlCommand("DELETE FROM RoomStaffUseTemp WHERE TransactionID = @TransactionID AND ComputerID = @ComputerID", objCnn)
                cmd.Parameters.AddWithValue("@TransactionID", transID)
                cmd.Parameters.AddWithValue("@ComputerID", transComID)
                cmd.ExecuteNonQuery()
            End Using
        End Sub

    End Class
End Namespace
