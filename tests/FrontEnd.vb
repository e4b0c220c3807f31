Imports POSTypeClass

''' <summary>
''' The front end's part in a test: the example's session set-up on the test database, a new
''' transaction row and the library's POSManageOrderModule, as the front end joins them.
''' </summary>
Public Class FrontEnd
    Public ReadOnly Session As FrontEndSession
    Public ReadOnly OrderModule As POSManageOrderModule
    Public ReadOnly Trans As Data_TransactionDetail

    Public Sub New(ByVal db As TestDatabase, Optional ByVal saleMode As Integer = 1)
        Session = New FrontEndSession(db.ConnectionString, 1, 1, 1)
        OrderModule = New POSManageOrderModule(Session.DBUtil, Session.Conn)
        Trans = Session.OpenTransaction(saleMode)
    End Sub

    ''' <summary>Adds a product of the example's data (C001 coffee 50, T002 tea 35.50) by its code.</summary>
    Public Sub Add(ByVal productCode As String, Optional ByVal amount As Decimal = 1)
        Dim resultText As String = ""
        Assert.True(Session.AddProductByCode(OrderModule, productCode, amount, Trans, resultText), resultText)
    End Sub

    ''' <summary>Rows of a query on the test database.</summary>
    Public Function Rows(ByVal sql As String) As DataTable
        Return Session.DBUtil.List(sql, Session.Conn)
    End Function
End Class

''' <summary>Answers a modal dialog by acting on it (clicking its buttons) once it is shown.</summary>
Public NotInheritable Class Dialogs
    ''' <summary>Runs answer on the next shown form of type T; call it before the job opens the dialog.</summary>
    Public Shared Sub Answer(Of T As Form)(ByVal answer As Action(Of T))
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms
                    If TypeOf f Is T AndAlso f.Visible Then
                        timer.Stop()
                        timer.Dispose()
                        answer(DirectCast(f, T))
                        Return
                    End If
                Next
            End Sub
        timer.Start()
    End Sub
End Class
