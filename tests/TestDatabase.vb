Imports System.IO
Imports POSMySQL.POSControl

''' <summary>
''' A fresh MariaDB database made from src/sql/schema.sql and src/sql/settings.sql, with the e-voucher
''' server's table (stubs/evoucher.sql) and the example's products, opened once for the whole test run.
''' POS_TEST_DB_CONNECTION names the server (no database); POS_TEST_DB_NAME the
''' database that is dropped and made again.
''' </summary>
Public Class TestDatabase
    Implements IDisposable

    Public ReadOnly DBUtil As New CDBUtil
    Public ReadOnly Conn As MySqlConnection
    ''' <summary>The connection string of the test database, for the front end's own connection.</summary>
    Public ReadOnly ConnectionString As String

    Public Sub New()
        Dim server As String = Environment.GetEnvironmentVariable("POS_TEST_DB_CONNECTION")
        If String.IsNullOrEmpty(server) Then server = "server=127.0.0.1;port=3306;uid=pos;pwd=pos;SslMode=None;CharSet=utf8mb4"
        Dim dbName As String = Environment.GetEnvironmentVariable("POS_TEST_DB_NAME")
        If String.IsNullOrEmpty(dbName) Then dbName = "pos_test"
        Conn = New MySqlConnection(server)
        Conn.Open()
        DBUtil.sqlExecute("DROP DATABASE IF EXISTS " & dbName, Conn)
        DBUtil.sqlExecute("CREATE DATABASE " & dbName & " CHARACTER SET utf8mb4", Conn)
        Conn.ChangeDatabase(dbName)
        ConnectionString = server & ";database=" & dbName
        Dim sqlFolder As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sql")
        For Each fileName As String In {"schema.sql", "settings.sql", "evoucher.sql", "products.sql"}
            Dim script As New MySqlScript(Conn, File.ReadAllText(Path.Combine(sqlFolder, fileName)))
            script.Execute()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Conn.Close()
    End Sub
End Class

<CollectionDefinition("Database")>
Public Class DatabaseCollection
    Implements ICollectionFixture(Of TestDatabase)
End Class
