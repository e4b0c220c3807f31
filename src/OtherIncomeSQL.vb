' Builds SQL text for the OrderTransactionOtherIncomeDetailFront table and runs it through
' CDBUtil.sqlExecute, returning its Integer result. It deletes a transaction's rows, inserts one
' or several rows, updates amounts and voids a row. Rows are chosen by TransactionID and
' ComputerID, narrowed by IncomeDetailID where given. IncomeAmount is written only when
' dtOtherIncomeField lists that column, and the insert column list and the value tuple add it
' under the same test so their counts match. Overloads that take a MySqlTransaction join the
' caller's transaction; the others run on the connection alone.
Imports MySql.Data.MySqlClient
Imports POSMySQL.POSControl
Imports POSMySQL
Imports pRoMiSeUtil
Imports POSDBSQLFront
Imports FrontUtil

''' <summary>
''' Shared SQL helpers for other-income detail rows; there is no instance state.
''' </summary>
Public Class OtherIncomeSQL
#Region "Delete Data"
    ''' <summary>
    ''' Runs without a transaction. groupOfIncomeID is a comma-separated ID list placed verbatim
    ''' inside IN (...); for example "3,5" adds "AND IncomeDetailID IN (3,5)".
    ''' </summary>
    Public Shared Function DeleteOtherIncomeDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, _
    ByVal transComID As Integer, ByVal groupOfIncomeID As String) As Integer
        Dim SQL_Str As String = "Delete From OrderTransactionOtherIncomeDetailFront Where TransactionID = " & transID & " AND ComputerID = " & transComID
        'If group of other income ID is '' then delete all data in OrderTransactionOtherIncomeDetailFront table for this TransactionID and ComputerID
        If Not groupOfIncomeID = "" Then
            SQL_Str &= " AND IncomeDetailID IN (" & groupOfIncomeID & ") "
        End If
        Return dbUtil.sqlExecute(SQL_Str, objCnn)
    End Function
    ''' <summary>
    ''' Same statement as the overload above, but run inside the caller's transaction.
    ''' </summary>
    Public Shared Function DeleteOtherIncomeDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal transID As Integer, _
    ByVal transComID As Integer, ByVal groupOfIncomeID As String) As Integer
        Dim SQL_Str As String = "Delete From OrderTransactionOtherIncomeDetailFront Where TransactionID = " & transID & " AND ComputerID = " & transComID
        'If group of other income ID is '' then delete all data in OrderTransactionOtherIncomeDetailFront table for this TransactionID and ComputerID
        If Not groupOfIncomeID = "" Then
            SQL_Str &= " AND IncomeDetailID IN (" & groupOfIncomeID & ") "
        End If
        Return dbUtil.sqlExecute(SQL_Str, objCnn, objTrans)
    End Function
#End Region

#Region "Insert data"
    ''' <summary>
    ''' Inserts a single row: builds one value tuple with VoidStaffID 0, the literal NULL for
    ''' VoidDateTime and an empty void note, then hands it to the overload below.
    ''' </summary>
    Public Shared Function InsertOtherIncomeDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal dtOtherIncomeField As DataTable, ByVal transID As Integer, _
    ByVal transComID As Integer, ByVal incomeDetailID As Integer, ByVal incomeTypeID As Integer, ByVal incomeAmount As Decimal, ByVal income As Decimal, ByVal incomeVAT As Decimal, ByVal VATType As Integer, ByVal incomePercent As Decimal, _
    ByVal incomeNote As String, ByVal incomeStatus As Integer, ByVal addDateTime As String) As Integer
        Dim strForInsert As String
        strForInsert = StringForInsertOtherIncomeDetail(dtOtherIncomeField, transID, transComID, incomeDetailID, incomeTypeID, incomeAmount, income, incomeVAT, VATType, incomePercent, incomeNote, incomeStatus, 0, "NULL", "", addDateTime)
        Return InsertOtherIncomeDetail(dbUtil, objCnn, objTrans, dtOtherIncomeField, strForInsert)
    End Function
    ''' <summary>
    ''' groupOfOtherIncome is one or more tuples from StringForInsertOtherIncomeDetail, joined by
    ''' commas, so several rows go in one statement.
    ''' </summary>
    Public Shared Function InsertOtherIncomeDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal dtOtherIncomeField As DataTable, ByVal groupOfOtherIncome As String) As Integer
        Dim IncomeAmount_Str As String = " "
        If POSUtilSQL.IsFieldNameExist(dtOtherIncomeField, "IncomeAmount") Then
            IncomeAmount_Str &= ", IncomeAmount "
        End If
        ' The column order here must match the value order in StringForInsertOtherIncomeDetail,
        ' including the trailing IncomeAmount.
        Dim SQL_Str As String = "Insert INTO OrderTransactionOtherIncomeDetailFront(TransactionID, ComputerID, IncomeDetailID, IncomeTypeID, Income, IncomeVAT, VATType, IncomePercent, IncomeNote, IncomeStatus, VoidStaffID, VoidDateTime, VoidNote, AddDateTime" & IncomeAmount_Str & ") VALUES" & groupOfOtherIncome
        Return dbUtil.sqlExecute(SQL_Str, objCnn, objTrans)
    End Function
    ''' <summary>
    ''' Returns one "(...)" value tuple. The two notes pass through ReplaceSuitableStringForSQL and
    ''' are quoted, while voidDateTime and addDateTime are inserted unquoted, so callers pass them
    ''' as ready SQL expressions such as NULL or a quoted literal.
    ''' </summary>
    Public Shared Function StringForInsertOtherIncomeDetail(ByVal dtOtherIncomeField As DataTable, ByVal transID As Integer, _
    ByVal transComID As Integer, ByVal incomeDetailID As Integer, ByVal incomeTypeID As Integer, ByVal incomeAmount As Decimal, ByVal income As Decimal, ByVal incomeVAT As Decimal, ByVal VATType As Integer, ByVal incomePercent As Decimal, _
    ByVal incomeNote As String, ByVal incomeStatus As Integer, ByVal voidStaffID As Integer, ByVal voidDateTime As String, ByVal voidNote As String, ByVal addDateTime As String) As String
        Dim IncomeAmount_Str As String = " "
        If POSUtilSQL.IsFieldNameExist(dtOtherIncomeField, "IncomeAmount") Then
            IncomeAmount_Str &= ", " & incomeAmount
        End If
        Dim strInsert As String = "(" & transID & ", " & transComID & ", " & incomeDetailID & ", " & incomeTypeID & ", " & income & ", " & incomeVAT & ", " & VATType & _
        ", " & incomePercent & ", '" & ReplaceSuitableStringForSQL(incomeNote) & "', " & incomeStatus & ", " & voidStaffID & ", " & voidDateTime & ", '" & ReplaceSuitableStringForSQL(voidNote) & "', " & addDateTime & "" & IncomeAmount_Str & ") "
        Return strInsert
    End Function
#End Region
#Region "Update Data"
    ''' <summary>
    ''' Updates amounts, note, status and AddDateTime of one row inside the caller's transaction;
    ''' addDateTime is inserted unquoted, as in inserts.
    ''' </summary>
    Public Shared Function UpdateIncomePriceInOtherIncomeDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal dtOtherIncomeField As DataTable, ByVal transID As Integer, _
   ByVal transComID As Integer, ByVal incomeID As Integer, ByVal incomeAmount As Decimal, ByVal income As Decimal, ByVal incomeVAT As Decimal, _
   ByVal incomeNote As String, ByVal incomeStatus As Integer, ByVal addDateTime As String) As Integer

        Dim SQL_Str As String
        ' Starts empty and is appended after the AddDateTime value, so the SET list is only
        ' extended when the IncomeAmount column exists.
        Dim IncomeAmount_Str As String = ""
        If POSUtilSQL.IsFieldNameExist(dtOtherIncomeField, "IncomeAmount") Then
            IncomeAmount_Str &= ", IncomeAmount = " & incomeAmount & " "
        End If
        SQL_Str = "Update OrderTransactionOtherIncomeDetailFront Set Income = " & income & ", IncomeVAT = " & incomeVAT & ", IncomeNote = '" & ReplaceSuitableStringForSQL(incomeNote) & "', IncomeStatus = " & incomeStatus & ", AddDateTime = " & addDateTime _
         & IncomeAmount_Str & " Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND IncomeDetailID = " & incomeID
        Return dbUtil.sqlExecute(SQL_Str, objCnn, objTrans)
    End Function
    ''' <summary>
    ''' Changes only Income and IncomeVAT of one row, using the connection without a transaction.
    ''' </summary>
    Public Shared Function UpdateIncomePriceAndVATInOtherIncomeDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer,
    ByVal transComID As Integer, ByVal incomeID As Integer, ByVal income As Decimal, ByVal incomeVAT As Decimal) As Integer

        Dim SQL_Str As String
        SQL_Str = "Update OrderTransactionOtherIncomeDetailFront Set Income = " & income & ", IncomeVAT = " & incomeVAT _
         & " Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND IncomeDetailID = " & incomeID
        Return dbUtil.sqlExecute(SQL_Str, objCnn)
    End Function
    ''' <summary>
    ''' Marks one row void by writing voidStatus into IncomeStatus together with the void staff,
    ''' time and note; voidDateTime is inserted unquoted.
    ''' </summary>
    Public Shared Function VoidOtherIncomeDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal incomeID As Integer, ByVal voidStatus As Integer, ByVal voidStaffID As Integer, ByVal voidNote As String, ByVal voidDateTime As String) As Integer

        Dim SQL_Str As String
        SQL_Str = "Update OrderTransactionOtherIncomeDetailFront Set IncomeStatus = " & voidStatus & ", VoidStaffID = " & voidStaffID & ", VoidDateTime = " & voidDateTime & ", VoidNote = '" & ReplaceSuitableStringForSQL(voidNote) & "' " _
         & "Where TransactionID = " & transID & " AND ComputerID = " & transComID & " AND IncomeDetailID = " & incomeID

        Return dbUtil.sqlExecute(SQL_Str, objCnn)
    End Function

#End Region
End Class
