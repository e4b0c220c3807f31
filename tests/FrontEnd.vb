Imports POSTypeClass

''' <summary>
''' The front end's part in a test: the example's session set-up on the test database, a new
''' transaction row and the library's POSManageOrderModule, as the front end joins them.
''' </summary>
Public Class FrontEnd
    Public ReadOnly Session As FrontEndSession
    Public ReadOnly OrderModule As POSManageOrderModule
    Public ReadOnly Trans As Data_TransactionDetail

    ''' <summary>A session of the shipped settings' computer 1 (no kitchen printing) or 2 (prints to the kitchen).</summary>
    Public Sub New(ByVal db As TestDatabase, Optional ByVal saleMode As Integer = 1, Optional ByVal computerID As Integer = 1)
        Dialogs.CancelPending()
        Session = New FrontEndSession(db.ConnectionString, 1, computerID, 1)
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

''' <summary>
''' Answers a modal dialog by acting on it (clicking its buttons) once it is shown. A dialog that no
''' answer takes within 20 seconds is closed and named on the console, so that a run never hangs.
''' </summary>
Public NotInheritable Class Dialogs
    Private Shared ReadOnly pending As New List(Of Timer)
    Private Shared guard As Timer
    Private Shared ReadOnly firstSeen As New Dictionary(Of Form, Date)

    ''' <summary>Runs answer on the next shown form of type T; call it before the job opens the dialog.</summary>
    Public Shared Sub Answer(Of T As Form)(ByVal answer As Action(Of T))
        StartGuard()
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                For Each f As Form In Application.OpenForms
                    If TypeOf f Is T AndAlso f.Visible Then
                        Stop_(timer)
                        answer(DirectCast(f, T))
                        Return
                    End If
                Next
            End Sub
        pending.Add(timer)
        timer.Start()
    End Sub

    ''' <summary>Drops the answers that no dialog took, so they can't answer a later test's dialog.</summary>
    Public Shared Sub CancelPending()
        For Each timer As Timer In pending.ToArray()
            Stop_(timer)
        Next
        StartGuard()
    End Sub

    ''' <summary>Clicks a cell of a table as the mouse does (press and release inside it).</summary>
    Public Shared Sub ClickCell(ByVal table As XPTable.Models.Table, ByVal row As Integer, ByVal column As Integer)
        Dim x As Integer = 0
        For c As Integer = 0 To column - 1
            If table.ColumnModel.Columns(c).Visible Then x += table.ColumnModel.Columns(c).Width
        Next
        x += table.ColumnModel.Columns(column).Width \ 2
        Dim rowHeight As Integer = If(table.TableModel.RowHeight < 1, 15, table.TableModel.RowHeight)
        Dim y As Integer = If(table.HeaderStyle = ColumnHeaderStyle.None, 0, table.ColumnModel.HeaderHeight) + row * rowHeight + rowHeight \ 2
        Dim args As New MouseEventArgs(MouseButtons.Left, 1, x, y, 0)
        For Each name As String In {"OnMouseDown", "OnMouseUp"}
            GetType(Control).GetMethod(name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(table, New Object() {args})
        Next
    End Sub

    Private Shared Sub Stop_(ByVal timer As Timer)
        timer.Stop()
        timer.Dispose()
        pending.Remove(timer)
    End Sub

    Private Shared Sub StartGuard()
        If guard IsNot Nothing Then Return
        guard = New Timer With {.Interval = 1000}
        AddHandler guard.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
                    If Not f.Visible Then Continue For
                    If Not firstSeen.ContainsKey(f) Then firstSeen(f) = Date.Now
                    If (Date.Now - firstSeen(f)).TotalSeconds > 20 Then
                        Console.WriteLine("Unanswered dialog closed: " & f.GetType().Name & " """ & f.Text & """")
                        firstSeen.Remove(f)
                        f.Close()
                    End If
                Next
            End Sub
        guard.Start()
    End Sub
End Class
