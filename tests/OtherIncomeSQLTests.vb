''' <summary>J29: the public class OtherIncomeSQL on the table OrderTransactionOtherIncomeDetailFront.</summary>
<Collection("Database")>
Public Class OtherIncomeSQLTests
    ''' <summary>
    ''' Shared fixture of the xUnit collection "Database", passed in by xUnit through the
    ''' constructor.
    ''' </summary>
    Private ReadOnly db As TestDatabase

    Public Sub New(ByVal database As TestDatabase)
        db = database
    End Sub

    ''' <summary>
    ''' Sorted by IncomeDetailID, so index 0 and 1 are the first and second detail inserted, as the
    ''' assertions expect.
    ''' </summary>
    Private Function IncomeRows(ByVal transID As Integer) As DataTable
        Return db.DBUtil.List("SELECT * FROM OrderTransactionOtherIncomeDetailFront WHERE TransactionID = " & transID & " ORDER BY IncomeDetailID", db.Conn)
    End Function

    <Fact>
    Public Sub InsertUpdateVoidAndDeleteOtherIncome()
        Const transID As Integer = 9001, compID As Integer = 1
        ' LIMIT 0 yields no rows but the full column set, which the insert and price-update
        ' helpers take as dtField.
        Dim dtField As DataTable = db.DBUtil.List("SELECT * FROM OrderTransactionOtherIncomeDetailFront LIMIT 0", db.Conn)
        Dim trans As MySqlTransaction = db.Conn.BeginTransaction()
        ' The apostrophe in the note is checked to come back unchanged.
        OtherIncomeSQL.InsertOtherIncomeDetail(db.DBUtil, db.Conn, trans, dtField, transID, compID, 1, 2, 3D, 150D, 9.81D, 1, 0D, "Corkage O'Brien", 0, "NOW()")
        OtherIncomeSQL.InsertOtherIncomeDetail(db.DBUtil, db.Conn, trans, dtField, transID, compID, 2, 5, 1D, 20D, 1.31D, 1, 0D, "Parking", 0, "NOW()")
        trans.Commit()
        Dim rows As DataTable = IncomeRows(transID)
        Assert.Equal(2, rows.Rows.Count)
        Assert.Equal("Corkage O'Brien", rows.Rows(0)("IncomeNote"))
        Assert.Equal(150D, CDec(rows.Rows(0)("Income")))
        Assert.Equal(3D, CDec(rows.Rows(0)("IncomeAmount")))
        Assert.True(IsDBNull(rows.Rows(0)("VoidDateTime")))

        trans = db.Conn.BeginTransaction()
        ' Update, void and delete return the count of affected rows: 1 for an existing detail, 0
        ' for a missing ID.
        Assert.Equal(1, OtherIncomeSQL.UpdateIncomePriceInOtherIncomeDetail(db.DBUtil, db.Conn, trans, dtField, transID, compID, 1, 4D, 200D, 13.08D, "Corkage", 0, "NOW()"))
        trans.Commit()
        Assert.Equal(1, OtherIncomeSQL.UpdateIncomePriceAndVATInOtherIncomeDetail(db.DBUtil, db.Conn, transID, compID, 2, 25D, 1.64D))
        ' An ID that is not there changes nothing.
        Assert.Equal(0, OtherIncomeSQL.UpdateIncomePriceAndVATInOtherIncomeDetail(db.DBUtil, db.Conn, transID, compID, 99, 1D, 0D))
        ' Detail 2 is voided with status 99 and staff 7; the read-back expects both and a set
        ' VoidDateTime.
        Assert.Equal(1, OtherIncomeSQL.VoidOtherIncomeDetail(db.DBUtil, db.Conn, transID, compID, 2, 99, 7, "wrong item", "NOW()"))
        rows = IncomeRows(transID)
        Assert.Equal(200D, CDec(rows.Rows(0)("Income")))
        Assert.Equal(4D, CDec(rows.Rows(0)("IncomeAmount")))
        Assert.Equal(25D, CDec(rows.Rows(1)("Income")))
        Assert.Equal(99, CInt(rows.Rows(1)("IncomeStatus")))
        Assert.Equal(7, CInt(rows.Rows(1)("VoidStaffID")))
        Assert.False(IsDBNull(rows.Rows(1)("VoidDateTime")))

        ' The ID text "2" deletes one row; an empty ID text then deletes the one row left, taking
        ' the count from 2 to 1 to 0.
        Assert.Equal(1, OtherIncomeSQL.DeleteOtherIncomeDetail(db.DBUtil, db.Conn, transID, compID, "2"))
        Assert.Equal(1, IncomeRows(transID).Rows.Count)
        Assert.Equal(1, OtherIncomeSQL.DeleteOtherIncomeDetail(db.DBUtil, db.Conn, transID, compID, ""))
        Assert.Equal(0, IncomeRows(transID).Rows.Count)
    End Sub
End Class
