' Small working replacement for the maker's POSMySQL library, which is not to be had: the module POSControl
' with its database helper CDBUtil (runs the SQL that it is given on the caller's MySqlConnection, and inside
' the caller's MySqlTransaction where one is passed, through MySql.Data), the class POSMySQL.POSOrderMySQL
' (product look-ups) and SqlArgs/SqlRun, the parameter helper that all the SQL replacements of this
' project use.
Imports MySql.Data.MySqlClient
Imports System.Globalization

Namespace POSMySQL
    Partial Public Module POSControl
        Public Class CDBUtil
            ''' <summary>Runs a query and returns its rows.</summary>
            Public Function List(ByVal sqlStatement As String, ByVal objCnn As MySqlConnection, Optional ByVal objTrans As MySqlTransaction = Nothing) As DataTable
                Dim dtResult As New DataTable
                Using cmd As New MySqlCommand(sqlStatement, objCnn, objTrans)
                    Using adapter As New MySqlDataAdapter(cmd)
                        adapter.Fill(dtResult)
                    End Using
                End Using
                Return dtResult
            End Function

            ''' <summary>Runs a statement that changes rows and returns how many it changed.</summary>
            Public Function sqlExecute(ByVal sqlStatement As String, ByVal objCnn As MySqlConnection, Optional ByVal objTrans As MySqlTransaction = Nothing) As Integer
                Using cmd As New MySqlCommand(sqlStatement, objCnn, objTrans)
                    Return cmd.ExecuteNonQuery()
                End Using
            End Function
        End Class
    End Module

    ''' <summary>
    ''' The values of one statement, each bound as a MySqlParameter (@p0, @p1, ...).
    ''' </summary>
    Friend Class SqlArgs
        Friend ReadOnly Values As New List(Of Object)

        ''' <summary>Adds a value and returns its parameter name.</summary>
        Friend Function Add(ByVal value As Object) As String
            If value Is Nothing Then value = DBNull.Value
            Values.Add(value)
            Return "@p" & (Values.Count - 1)
        End Function

        ''' <summary>Adds each number of a comma-separated list ("3, 5, 8") and returns "(@pN, @pM, ...)".</summary>
        Friend Function AddList(ByVal csv As String) As String
            Dim names As New List(Of String)
            If csv IsNot Nothing Then
                For Each part As String In csv.Replace("(", "").Replace(")", "").Split(","c)
                    If part.Trim() <> "" Then names.Add(Add(CDec(Val(part.Trim()))))
                Next
            End If
            If names.Count = 0 Then Return "(NULL)"
            Return "(" & String.Join(", ", names) & ")"
        End Function

        ''' <summary>Adds each number of an array and returns "(@pN, @pM, ...)".</summary>
        Friend Function AddList(ByVal ids() As Integer) As String
            If ids Is Nothing OrElse ids.Length = 0 Then Return "(NULL)"
            Dim names As New List(Of String)
            For Each id As Integer In ids
                names.Add(Add(id))
            Next
            Return "(" & String.Join(", ", names) & ")"
        End Function
    End Class

    ''' <summary>
    ''' Runs parameterised SQL on the caller's connection and transaction.
    ''' </summary>
    Friend Module SqlRun
        Private Function NewCommand(ByVal conn As MySqlConnection, ByVal trans As MySqlTransaction, ByVal sql As String, ByVal args As SqlArgs) As MySqlCommand
            Dim cmd As New MySqlCommand(sql, conn, trans)
            If args IsNot Nothing Then
                For i As Integer = 0 To args.Values.Count - 1
                    cmd.Parameters.AddWithValue("@p" & i, args.Values(i))
                Next
            End If
            Return cmd
        End Function

        ''' <summary>Returns the rows of a query.</summary>
        Friend Function Query(ByVal conn As MySqlConnection, ByVal trans As MySqlTransaction, ByVal sql As String, ByVal args As SqlArgs) As DataTable
            Dim dt As New DataTable
            Using cmd As MySqlCommand = NewCommand(conn, trans, sql, args)
                Using adapter As New MySqlDataAdapter(cmd)
                    adapter.Fill(dt)
                End Using
            End Using
            Return dt
        End Function

        ''' <summary>Runs a statement and returns the number of rows it changed.</summary>
        Friend Function Execute(ByVal conn As MySqlConnection, ByVal trans As MySqlTransaction, ByVal sql As String, ByVal args As SqlArgs) As Integer
            Using cmd As MySqlCommand = NewCommand(conn, trans, sql, args)
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        ''' <summary>Returns the first column of the first row, or Nothing.</summary>
        Friend Function Scalar(ByVal conn As MySqlConnection, ByVal trans As MySqlTransaction, ByVal sql As String, ByVal args As SqlArgs) As Object
            Using cmd As MySqlCommand = NewCommand(conn, trans, sql, args)
                Dim value As Object = cmd.ExecuteScalar()
                If value Is Nothing OrElse IsDBNull(value) Then Return Nothing
                Return value
            End Using
        End Function

        ''' <summary>
        ''' Turns a date that callers pass as SQL text ('2024-05-01', {d '2024-05-01'}, ...) or as a Date
        ''' into a value for a parameter.
        ''' </summary>
        Friend Function DateValue(ByVal value As Object) As Object
            If value Is Nothing OrElse IsDBNull(value) Then Return DBNull.Value
            If TypeOf value Is Date Then Return value
            Dim text As String = CStr(value).Trim()
            If text = "" OrElse text.ToUpperInvariant() = "NULL" Then Return DBNull.Value
            text = text.Trim("{"c, "}"c).Trim()
            If text.StartsWith("ts ", StringComparison.OrdinalIgnoreCase) Then text = text.Substring(3).Trim()
            If text.StartsWith("d ", StringComparison.OrdinalIgnoreCase) Then text = text.Substring(2).Trim()
            text = text.Trim("'"c, """"c)
            Dim result As Date
            Dim formats() As String = {"yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd H:mm:ss", "yyyy-MM-dd HH:mm", "yyyy-MM-dd", "yyyy-M-d H:m:s", "yyyy-M-d"}
            If Date.TryParseExact(text, formats, CultureInfo.InvariantCulture, DateTimeStyles.None, result) Then Return result
            If Date.TryParse(text, CultureInfo.InvariantCulture, DateTimeStyles.None, result) Then Return result
            Return text
        End Function
    End Module
    ''' <summary>
    ''' Product look-ups of the older order SQL library.
    ''' </summary>
    Public Class POSOrderMySQL
        ''' <summary>True when the product has a buffet setting row.</summary>
        Public Shared Function IsBuffetProduct(ByVal dbUtil As POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal productID As Integer) As Boolean
            Dim args As New SqlArgs
            Dim dt As DataTable = SqlRun.Query(objCnn, Nothing, "Select ProductBuffetID From ProductBuffetSetting Where ProductBuffetID = " & args.Add(productID), args)
            Return dt.Rows.Count > 0
        End Function

        ''' <summary>Returns the prepaid (top-up) setting rows of the product.</summary>
        Public Shared Function GetPrepaidProductDetail(ByVal dbUtil As POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal productID As Integer) As DataTable
            Dim args As New SqlArgs
            Return SqlRun.Query(objCnn, Nothing, "Select * From ProductPrepaidSetting Where ProductPrepaidID = " & args.Add(productID), args)
        End Function
    End Class
End Namespace
