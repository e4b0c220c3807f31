' Stand-in for the maker's POSPrintJobOrder library: submitting order lines to the kitchen and printing
' them on the kitchen printers or sending them to the kitchen display (KDS). The database work is done
' for real on the project's tables: submitted lines move from OrderStatusID 2 to 1 and 7 to 5, printed
' lines get PrintStatus 2, each print job is recorded (OrderPrintNoRecordFront, PrintJobOrderDetailFront)
' and the KDS rows, refresh requests and printer redirect are kept in their tables.
' The printers and KDS screens are devices that cannot be had here: in place of a printer each print
' job is written as a UTF-8 text file (which orders, which printer, what text) into the folder named by
' the environment variable POS_PRINTJOB_FOLDER, by default the folder POSPrintJobOrder under the temp
' folder. Printer 0 stands for the computer's own printer (summaries), and a KDS job without a
' redirect printer is written with printer "KDS".
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports MySql.Data.MySqlClient
Imports POSMySQL

Namespace POSPrintJobOrder

    ''' <summary>Constants of the print job library that the price calculation uses.</summary>
    Public Class ClassPrintJobOrder
        ''' <summary>Rounding to whole units (1 baht).</summary>
        Public Const ROUNDTO_1 As POSTypeClass.RoundTo = POSTypeClass.RoundTo.Baht
    End Class

    ''' <summary>Order line values of the print job library.</summary>
    Public Class clsPrintJobOrder
        ''' <summary>
        ''' Starting OrderStatusID of a new order line: Printed (2) waits to be submitted and printed
        ''' in the kitchen, NewStatus (1, as any new line) needs no kitchen.
        ''' </summary>
        Public Enum OrderDetailStatus As Integer
            NewStatus = 1
            Printed = 2
        End Enum
    End Class

    ''' <summary>Submits orders to the kitchen and writes their print jobs.</summary>
    Public Class POSPrintJobOrder

        ''' <summary>Environment variable naming the folder the print jobs are written to.</summary>
        Public Const PRINT_FOLDER_SETTING As String = "POS_PRINTJOB_FOLDER"

        Private ReadOnly objCnn As MySqlConnection

        ''' <summary>What is printed at the top of a job.</summary>
        Private Class JobHeader
            Public Title As String = ""
            Public FrontFunctionID As Integer
            Public TransactionID As Integer
            Public ComputerID As Integer
            Public SaleMode As Integer
            Public TableID As Integer
            Public TableName As String = ""
            Public NoCustomer As Integer
            Public TransactionName As String = ""
            Public StaffID As Integer
            Public StaffName As String = ""
            Public SaleDate As Date
            Public FromComputerID As Integer
            Public Reason As String = ""
        End Class

        Public Sub New(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal isFromWebService As Boolean)
            Me.objCnn = objCnn
        End Sub

#Region "Submit and print"

        ''' <summary>
        ''' Submits the new (2) and edited (7) lines of the transaction: they become 1 and 5, and the
        ''' new lines get the submit time, which makes them one order round. Unless isSaveOrderOnly,
        ''' the submitted lines waiting for a printer (PrintStatus 1) are printed, one job per
        ''' printer, and get PrintStatus 2 and the printers they were printed on.
        ''' </summary>
        Public Function SubmitAndPrintProduct(ByVal transID As Integer, ByVal transComID As Integer, ByVal saleMode As Integer, ByVal tableID As Integer, _
                                              ByVal staffID As Integer, ByVal staffCode As String, ByVal staffFirstName As String, ByVal staffLastName As String, _
                                              ByVal saleDate As Date, ByVal computerID As Integer, ByVal isSplitTransaction As Boolean, ByVal isSaveOrderOnly As Boolean, _
                                              ByRef resultText As String) As Boolean
            Try
                Dim dtOrder As DataTable = ListOrders(transID, transComID, Nothing, " AND od.OrderStatusID IN (2, 7) ")

                Dim args As New SqlArgs
                SqlRun.Execute(objCnn, Nothing, "Update OrderDetailFront Set SubmitOrderDateTime = IF(OrderStatusID = 2, NOW(), SubmitOrderDateTime), " & _
                               "OrderStatusID = CASE OrderStatusID WHEN 2 THEN 1 ELSE 5 END " & _
                               "Where TransactionID = " & args.Add(transID) & " AND ComputerID = " & args.Add(transComID) & " AND OrderStatusID IN (2, 7)", args)

                If Not isSaveOrderOnly Then
                    Dim header As JobHeader = NewHeader("ORDER", 0, transID, transComID, saleMode, tableID, "", 0, "", _
                                                        staffID, staffCode, staffFirstName, staffLastName, saleDate, computerID, "")
                    Dim printRows As New List(Of DataRow)
                    For Each row As DataRow In dtOrder.Rows
                        If Not IsDBNull(row("PrintStatus")) AndAlso CInt(row("PrintStatus")) = 1 Then printRows.Add(row)
                    Next
                    Dim printedOrderIDs As List(Of Integer) = PrintOrdersByPrinter(header, printRows, True, True)
                    If printedOrderIDs.Count > 0 Then
                        args = New SqlArgs
                        SqlRun.Execute(objCnn, Nothing, "Update OrderDetailFront Set PrintStatus = 2, PrinterID = IF(PrinterID IN ('', '0'), IFNULL((Select p.PrinterID " & _
                                       "From Products p Where p.ProductID = OrderDetailFront.ProductID), ''), PrinterID) Where TransactionID = " & args.Add(transID) & _
                                       " AND ComputerID = " & args.Add(transComID) & " AND OrderDetailID IN " & args.AddList(printedOrderIDs.ToArray()), args)
                    End If
                End If
            Catch ex As Exception
                resultText = ex.Message
                Return False
            End Try
            resultText = ""
            Return True
        End Function

        ''' <summary>
        ''' Prints a changed amount or comment of one submitted line (e.g. front function 18) on the
        ''' line's printers.
        ''' </summary>
        Public Sub PrintEditOrder(ByVal editOrderID As Integer, ByVal transID As Integer, ByVal transComID As Integer, ByVal tableID As Integer, _
                                  ByVal tableName As String, ByVal staffID As Integer, ByVal staffName As String, ByVal noCustomer As Integer, _
                                  ByVal transactionName As String, ByVal newAmount As Decimal, ByVal comment As String, ByVal printComplimentMessage As Boolean, _
                                  ByVal computerID As Integer, ByVal frontFunctionID As Integer, ByVal isSplitTransaction As Boolean)
            Dim header As JobHeader = NewHeader("", frontFunctionID, transID, transComID, 0, tableID, tableName, noCustomer, transactionName, _
                                                staffID, staffName, "", "", Date.MinValue, computerID, "")
            Dim dtOrder As DataTable = ListOrders(transID, transComID, New List(Of Integer)(New Integer() {editOrderID}), "")
            For Each row As DataRow In dtOrder.Rows
                row("Amount") = newAmount
                row("Comment") = comment
            Next
            PrintOrdersByPrinter(header, New List(Of DataRow)(dtOrder.Select()), False, True)
        End Sub

#End Region

#Region "Reprint"

        ''' <summary>
        ''' Prints the given lines (a list such as "12, 15") again on their printers, titled by
        ''' printTitle or by the front function (14 reprint, 16 return, 17 void, 18 edit). When
        ''' isRecordPrintNo, each job's print number is kept in OrderPrintNoRecordFront.
        ''' </summary>
        Public Function RePrintJobOrderFromFront(ByVal transID As Integer, ByVal transComID As Integer, ByVal groupOfOrderID As String, ByVal saleMode As Integer, _
                                                 ByVal tableID As Integer, ByVal tableName As String, ByVal noCustomer As Integer, ByVal transactionName As String, _
                                                 ByVal printComplimentMessage As Boolean, ByVal staffID As Integer, ByVal staffCode As String, _
                                                 ByVal staffFirstName As String, ByVal staffLastName As String, ByVal saleDate As Date, ByVal computerID As Integer, _
                                                 ByVal frontFunctionID As Integer, ByVal printTitle As String, ByVal reason As String, ByVal isSplitTransaction As Boolean, _
                                                 ByVal isRecordPrintNo As Boolean, ByRef resultText As String) As Boolean
            Try
                Dim header As JobHeader = NewHeader(printTitle, frontFunctionID, transID, transComID, saleMode, tableID, tableName, noCustomer, transactionName, _
                                                    staffID, staffCode, staffFirstName, staffLastName, saleDate, computerID, reason)
                Dim dtOrder As DataTable = ListOrders(transID, transComID, ParseIDList(groupOfOrderID), "")
                PrintOrdersByPrinter(header, New List(Of DataRow)(dtOrder.Select()), False, isRecordPrintNo)
            Catch ex As Exception
                resultText = ex.Message
                Return False
            End Try
            resultText = ""
            Return True
        End Function

        ''' <summary>Prints the given lines again on their printers (sale mode and reason not given).</summary>
        Public Function RePrintJobOrderFromFront(ByVal transID As Integer, ByVal transComID As Integer, ByVal groupOfOrderID As String, _
                                                 ByVal tableID As Integer, ByVal tableName As String, ByVal noCustomer As Integer, ByVal transactionName As String, _
                                                 ByVal printComplimentMessage As Boolean, ByVal staffID As Integer, ByVal staffCode As String, _
                                                 ByVal staffFirstName As String, ByVal staffLastName As String, ByVal saleDate As Date, ByVal computerID As Integer, _
                                                 ByVal frontFunctionID As Integer, ByVal isSplitTransaction As Boolean, ByRef resultText As String) As Boolean
            Return RePrintJobOrderFromFront(transID, transComID, groupOfOrderID, 0, tableID, tableName, noCustomer, transactionName, printComplimentMessage, _
                                            staffID, staffCode, staffFirstName, staffLastName, saleDate, computerID, frontFunctionID, "", "", _
                                            isSplitTransaction, True, resultText)
        End Function

        ''' <summary>
        ''' Prints one submit round again as a summary with prices and total on the computer's own
        ''' printer (0). "-1" as the list gives a summary without lines.
        ''' </summary>
        Public Function RePrintOrderSummaryPrice(ByVal transID As Integer, ByVal transComID As Integer, ByVal groupOfOrderID As String, ByVal saleMode As Integer, _
                                                 ByVal tableID As Integer, ByVal tableName As String, ByVal noCustomer As Integer, ByVal customerName As String, _
                                                 ByVal staffID As Integer, ByVal staffCode As String, ByVal staffFirstName As String, ByVal staffLastName As String, _
                                                 ByVal saleDate As Date, ByVal computerID As Integer, ByVal fromScreen As Integer, ByVal isSplitTransaction As Boolean, _
                                                 ByVal submitOrderNo As Integer, ByVal isRecordPrintNo As Boolean, ByRef resultText As String) As Boolean
            Try
                Dim header As JobHeader = NewHeader("ORDER SUMMARY, ROUND " & submitOrderNo, 0, transID, transComID, saleMode, tableID, tableName, noCustomer, _
                                                    customerName, staffID, staffCode, staffFirstName, staffLastName, saleDate, computerID, "")
                Dim dtOrder As DataTable = ListOrders(transID, transComID, ParseIDList(groupOfOrderID), "")
                PrintJob(header, 0, "0", New List(Of DataRow)(dtOrder.Select()), True, isRecordPrintNo)
            Catch ex As Exception
                resultText = ex.Message
                Return False
            End Try
            resultText = ""
            Return True
        End Function

        ''' <summary>
        ''' Number of print jobs (distinct print numbers) recorded in PrintJobOrderDetailFront for
        ''' order lines taken on the given computers (a list of OrderComputerID such as "1, 3").
        ''' </summary>
        Public Function GetNoOfPrintNoInPrintJobOrder(ByVal groupOfOrderFromComputerID As String) As Integer
            Dim computerIDs As List(Of Integer) = ParseIDList(groupOfOrderFromComputerID)
            If computerIDs.Count = 0 Then Return 0
            Dim args As New SqlArgs
            Return CInt(SqlRun.Scalar(objCnn, Nothing, "Select Count(Distinct TransactionID, ComputerID, PrintNo) From PrintJobOrderDetailFront " & _
                                      "Where IsPrintSummary = 0 AND OrderComputerID IN " & args.AddList(computerIDs.ToArray()), args))
        End Function

#End Region

#Region "KDS"

        ''' <summary>
        ''' Sends new lines (a list such as "12, 15", or "" for every line still at status 2) to the
        ''' kitchen display: each line not yet there gets a row in KDS_OrderProcessDetailFront, and the
        ''' lines are written as one KDS job (to the redirect printer while one is set).
        ''' </summary>
        Public Function SubmitOrderToKDSProcessAfterAddNewOrder(ByVal transID As Integer, ByVal transComID As Integer, ByVal groupOfOrderID As String, _
                                                                ByVal saleMode As Integer, ByVal tableID As Integer, ByVal staffID As Integer, ByVal staffCode As String, _
                                                                ByVal staffFirstName As String, ByVal staffLastName As String, ByVal saleDate As Date, _
                                                                ByVal computerID As Integer, ByVal isSplitTransaction As Boolean, ByRef resultText As String) As Boolean
            Try
                Dim dtOrder As DataTable
                If Trim(groupOfOrderID) = "" Then
                    dtOrder = ListOrders(transID, transComID, Nothing, " AND od.OrderStatusID = 2 ")
                Else
                    dtOrder = ListOrders(transID, transComID, ParseIDList(groupOfOrderID), "")
                End If
                Dim newRows As New List(Of DataRow)
                For Each row As DataRow In dtOrder.Rows
                    Dim args As New SqlArgs
                    Dim t As String = args.Add(transID), c As String = args.Add(transComID), o As String = args.Add(row("OrderDetailID"))
                    Dim inserted As Integer = SqlRun.Execute(objCnn, Nothing, "Insert INTO KDS_OrderProcessDetailFront(TransactionID, ComputerID, OrderDetailID, ProductID, Amount, " & _
                                                             "OrderComment, TableID, ProcessStatus, SubmitOrderDateTime) Select " & t & ", " & c & ", " & o & ", " & _
                                                             args.Add(row("ProductID")) & ", " & args.Add(row("Amount")) & ", " & args.Add(If(IsDBNull(row("Comment")), "", row("Comment"))) & _
                                                             ", " & args.Add(tableID) & ", 0, NOW() From DUAL Where NOT EXISTS (Select 1 From KDS_OrderProcessDetailFront " & _
                                                             "Where TransactionID = " & t & " AND ComputerID = " & c & " AND OrderDetailID = " & o & ")", args)
                    If inserted > 0 Then newRows.Add(row)
                Next
                If newRows.Count > 0 Then
                    Dim header As JobHeader = NewHeader("KDS ORDER", 0, transID, transComID, saleMode, tableID, "", 0, "", _
                                                        staffID, staffCode, staffFirstName, staffLastName, saleDate, computerID, "")
                    Dim redirectPrinterID As Integer = GetActiveRedirectPrinterID()
                    If redirectPrinterID > 0 Then
                        PrintJob(header, redirectPrinterID, CStr(redirectPrinterID), newRows, False, True)
                    Else
                        PrintJob(header, 0, "KDS", newRows, False, False)
                    End If
                End If
            Catch ex As Exception
                resultText = ex.Message
                Return False
            End Try
            resultText = ""
            Return True
        End Function

        ''' <summary>
        ''' Prints the lines of a held transaction (all but the cancelled ones, 3 and 4) as a summary
        ''' on the redirect printer while one is set, otherwise on the computer's own printer.
        ''' </summary>
        Public Sub KDS_PrintOrderProcessSummaryToPrinterWhenHoldTransaction(ByVal transID As Integer, ByVal transComID As Integer, ByVal computerID As Integer, ByRef resultText As String)
            Try
                Dim header As JobHeader = NewHeader("KDS SUMMARY, HOLD", 0, transID, transComID, 0, 0, "", 0, "", 0, "", "", "", Date.MinValue, computerID, "")
                Dim dtOrder As DataTable = ListOrders(transID, transComID, Nothing, " AND od.OrderStatusID NOT IN (3, 4) ")
                Dim printerID As Integer = Math.Max(GetActiveRedirectPrinterID(), 0)
                PrintJob(header, printerID, CStr(printerID), New List(Of DataRow)(dtOrder.Select()), False, True)
                resultText = ""
            Catch ex As Exception
                resultText = ex.Message
            End Try
        End Sub

        ''' <summary>
        ''' Queues a refresh of the transaction for the KDS screens (KDS_RefreshDisplayData). The
        ''' message to the screens is not sent: there are no screens here.
        ''' </summary>
        Public Sub InsertKDSRefreshDataForDisplayQueueAndSendMessage(ByVal transID As Integer, ByVal transComID As Integer, ByVal computerID As Integer)
            Dim args As New SqlArgs
            SqlRun.Execute(objCnn, Nothing, "Insert INTO KDS_RefreshDisplayData(FromComputerID, TransactionID, ComputerID, RefreshData, InsertDateTime) " & _
                           "Values(" & args.Add(computerID) & ", " & args.Add(transID) & ", " & args.Add(transComID) & ", '', NOW())", args)
        End Sub

        ''' <summary>
        ''' Queues the refresh text of changed KDS lines for the KDS screens (KDS_RefreshDisplayData),
        ''' stamped with updateDateTime (MySQL date-time text, quoted or not).
        ''' </summary>
        Public Sub InsertRefreshKDSForDisplayData(ByVal computerID As Integer, ByVal refreshData As String, ByVal updateDateTime As String)
            Dim insertDate As Date
            If Not Date.TryParseExact(Trim(updateDateTime).Trim("'"c), "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture, DateTimeStyles.None, insertDate) Then
                insertDate = Now
            End If
            Dim args As New SqlArgs
            SqlRun.Execute(objCnn, Nothing, "Insert INTO KDS_RefreshDisplayData(FromComputerID, TransactionID, ComputerID, RefreshData, InsertDateTime) " & _
                           "Values(" & args.Add(computerID) & ", 0, 0, " & args.Add(refreshData) & ", " & args.Add(insertDate) & ")", args)
        End Sub

        ''' <summary>Sends the KDS lines to a printer until cleared: the new redirect is kept in KDS_RedirectToPrinter.</summary>
        Public Function KDS_SetKDSRedirectToPrinter(ByVal staffID As Integer, ByVal toPrinterID As Integer, ByRef resultText As String) As Boolean
            Try
                ClearActiveRedirect(staffID)
                Dim args As New SqlArgs
                SqlRun.Execute(objCnn, Nothing, "Insert INTO KDS_RedirectToPrinter(ToPrinterID, IsActive, SetStaffID, SetDateTime) Values(" & _
                               args.Add(toPrinterID) & ", 1, " & args.Add(staffID) & ", NOW())", args)
            Catch ex As Exception
                resultText = ex.Message
                Return False
            End Try
            resultText = ""
            Return True
        End Function

        ''' <summary>Ends the redirect of the KDS lines to a printer.</summary>
        Public Function KDS_ClearKDSRedirectToPrinter(ByVal staffID As Integer, ByRef resultText As String) As Boolean
            Try
                ClearActiveRedirect(staffID)
            Catch ex As Exception
                resultText = ex.Message
                Return False
            End Try
            resultText = ""
            Return True
        End Function

        ''' <summary>
        ''' True while the KDS lines are redirected to a printer (the active row of KDS_RedirectToPrinter).
        ''' Data_RedirectPrinterTo has no fields yet, so redirectToPrinter is only created, not filled.
        ''' </summary>
        Public Function KDS_IsKDSRedirectToPrinter(ByRef redirectToPrinter As POSTypeClass.Data_RedirectPrinterTo) As Boolean
            Dim dt As DataTable = SqlRun.Query(objCnn, Nothing, "Select ToPrinterID, SetStaffID, SetDateTime From KDS_RedirectToPrinter Where IsActive = 1 " & _
                                               "Order By RedirectID DESC Limit 1", Nothing)
            If dt.Rows.Count = 0 Then Return False
            If redirectToPrinter Is Nothing Then redirectToPrinter = New POSTypeClass.Data_RedirectPrinterTo
            Return True
        End Function

        ''' <summary>The printer of the latest redirect, whether still set or cleared; 0 when there was none.</summary>
        Public Function KDS_GetLastKDSRedirectToPrinterID() As Integer
            Dim dt As DataTable = SqlRun.Query(objCnn, Nothing, "Select ToPrinterID From KDS_RedirectToPrinter Order By RedirectID DESC Limit 1", Nothing)
            If dt.Rows.Count = 0 Then Return 0
            Return CInt(dt.Rows(0)("ToPrinterID"))
        End Function

        Private Sub ClearActiveRedirect(ByVal staffID As Integer)
            Dim args As New SqlArgs
            SqlRun.Execute(objCnn, Nothing, "Update KDS_RedirectToPrinter Set IsActive = 0, ClearStaffID = " & args.Add(staffID) & ", ClearDateTime = NOW() Where IsActive = 1", args)
        End Sub

        Private Function GetActiveRedirectPrinterID() As Integer
            Dim dt As DataTable = SqlRun.Query(objCnn, Nothing, "Select ToPrinterID From KDS_RedirectToPrinter Where IsActive = 1 Order By RedirectID DESC Limit 1", Nothing)
            If dt.Rows.Count = 0 Then Return 0
            Return CInt(dt.Rows(0)("ToPrinterID"))
        End Function

#End Region

#Region "Print jobs"

        Private Shared Function NewHeader(ByVal title As String, ByVal frontFunctionID As Integer, ByVal transID As Integer, ByVal transComID As Integer, _
                                          ByVal saleMode As Integer, ByVal tableID As Integer, ByVal tableName As String, ByVal noCustomer As Integer, _
                                          ByVal transactionName As String, ByVal staffID As Integer, ByVal staffCode As String, ByVal staffFirstName As String, _
                                          ByVal staffLastName As String, ByVal saleDate As Date, ByVal computerID As Integer, ByVal reason As String) As JobHeader
            Dim header As New JobHeader
            If title = "" Then
                Select Case frontFunctionID
                    Case 14 : title = "REPRINT ORDER"
                    Case 16 : title = "RETURN ORDER"
                    Case 17 : title = "VOID ORDER"
                    Case 18 : title = "EDIT ORDER"
                    Case Else : title = "ORDER"
                End Select
            End If
            header.Title = title
            header.FrontFunctionID = frontFunctionID
            header.TransactionID = transID
            header.ComputerID = transComID
            header.SaleMode = saleMode
            header.TableID = tableID
            header.TableName = tableName
            header.NoCustomer = noCustomer
            header.TransactionName = transactionName
            header.StaffID = staffID
            header.StaffName = Trim(Trim(staffCode & " " & staffFirstName) & " " & staffLastName)
            header.SaleDate = saleDate
            header.FromComputerID = computerID
            header.Reason = reason
            Return header
        End Function

        ''' <summary>
        ''' Writes one job per printer of the lines (a line whose PrinterID lists several printers goes
        ''' to each; lines without a printer are not printed) and returns the printed OrderDetailIDs.
        ''' </summary>
        Private Function PrintOrdersByPrinter(ByVal header As JobHeader, ByVal orderRows As List(Of DataRow), ByVal isSubmitJob As Boolean, _
                                              ByVal isRecordPrintNo As Boolean) As List(Of Integer)
            Dim rowsByPrinter As New SortedDictionary(Of Integer, List(Of DataRow))
            Dim printedOrderIDs As New List(Of Integer)
            For Each row As DataRow In orderRows
                For Each printerID As Integer In ParseIDList(If(IsDBNull(row("PrinterID")), "", CStr(row("PrinterID"))))
                    If printerID <= 0 Then Continue For
                    If Not rowsByPrinter.ContainsKey(printerID) Then rowsByPrinter.Add(printerID, New List(Of DataRow))
                    rowsByPrinter(printerID).Add(row)
                    If Not printedOrderIDs.Contains(CInt(row("OrderDetailID"))) Then printedOrderIDs.Add(CInt(row("OrderDetailID")))
                Next
            Next
            For Each printerRows As KeyValuePair(Of Integer, List(Of DataRow)) In rowsByPrinter
                Dim printNo As Integer = PrintJob(header, printerRows.Key, CStr(printerRows.Key), printerRows.Value, False, isRecordPrintNo)
                If isSubmitJob Then
                    For Each row As DataRow In printerRows.Value
                        Dim args As New SqlArgs
                        SqlRun.Execute(objCnn, Nothing, "Insert INTO PrintJobOrderDetailFront(TransactionID, ComputerID, OrderDetailID, PrintNo, PrinterID, OrderComputerID, " & _
                                       "IsPrintSummary, JobOrderStatus, InsertDateTime, PrintDateTime) Values(" & args.Add(header.TransactionID) & ", " & _
                                       args.Add(header.ComputerID) & ", " & args.Add(row("OrderDetailID")) & ", " & args.Add(printNo) & ", " & _
                                       args.Add(printerRows.Key) & ", " & args.Add(row("OrderComputerID")) & ", 0, 2, NOW(), NOW())", args)
                    Next
                End If
            Next
            Return printedOrderIDs
        End Function

        ''' <summary>
        ''' Writes one job file for a printer. When isRecordPrintNo the job gets the transaction's next
        ''' print number, kept in OrderPrintNoRecordFront, which is returned; otherwise 0.
        ''' </summary>
        Private Function PrintJob(ByVal header As JobHeader, ByVal printerID As Integer, ByVal printerName As String, ByVal orderRows As List(Of DataRow), _
                                  ByVal withPrice As Boolean, ByVal isRecordPrintNo As Boolean) As Integer
            Dim printNo As Integer = 0
            If isRecordPrintNo Then
                Dim args As New SqlArgs
                printNo = CInt(SqlRun.Scalar(objCnn, Nothing, "Select IFNULL(Max(PrintNo), 0) + 1 From OrderPrintNoRecordFront " & _
                                             "Where TransactionID = " & args.Add(header.TransactionID) & " AND ComputerID = " & args.Add(header.ComputerID), args))
            End If
            Dim printTime As Date = Now
            Dim inv As CultureInfo = CultureInfo.InvariantCulture
            Dim text As New StringBuilder
            text.AppendLine(header.Title)
            text.AppendLine("Printer     : " & printerName)
            If isRecordPrintNo Then text.AppendLine("Print no.   : " & printNo)
            text.AppendLine("Transaction : " & header.TransactionID & " / computer " & header.ComputerID)
            If header.TableName <> "" Then
                text.AppendLine("Table       : " & header.TableName & " (" & header.TableID & ")")
            ElseIf header.TableID <> 0 Then
                text.AppendLine("Table       : " & header.TableID)
            End If
            If header.NoCustomer <> 0 Then text.AppendLine("Customers   : " & header.NoCustomer)
            If header.TransactionName <> "" Then text.AppendLine("Name        : " & header.TransactionName)
            If header.SaleMode <> 0 Then text.AppendLine("Sale mode   : " & header.SaleMode)
            If header.StaffName <> "" Then text.AppendLine("Staff       : " & header.StaffName & " (" & header.StaffID & ")")
            If header.Reason <> "" Then text.AppendLine("Reason      : " & header.Reason)
            If header.SaleDate <> Date.MinValue Then text.AppendLine("Sale date   : " & header.SaleDate.ToString("yyyy-MM-dd", inv))
            text.AppendLine("Printed     : " & printTime.ToString("yyyy-MM-dd HH:mm:ss", inv) & " by computer " & header.FromComputerID)
            text.AppendLine(New String("-"c, 48))
            Dim total As Decimal = 0
            For Each row As DataRow In orderRows
                Dim amount As Decimal = If(IsDBNull(row("Amount")), 0D, CDec(row("Amount")))
                Dim line As String = CStr(row("OrderDetailID")).PadLeft(5) & "  " & CStr(If(IsDBNull(row("ProductName")), "", row("ProductName"))).PadRight(28) & _
                                     amount.ToString("0.###", inv).PadLeft(7)
                If withPrice Then
                    Dim price As Decimal = If(IsDBNull(row("Price")), 0D, CDec(row("Price")))
                    line &= (price * amount).ToString("0.00", inv).PadLeft(12)
                    total += price * amount
                End If
                text.AppendLine(line)
                If Not IsDBNull(row("Comment")) AndAlso CStr(row("Comment")) <> "" Then text.AppendLine("       * " & CStr(row("Comment")))
            Next
            text.AppendLine(New String("-"c, 48))
            If withPrice Then text.AppendLine("Total" & total.ToString("0.00", inv).PadLeft(54))

            Dim folder As String = Environment.GetEnvironmentVariable(PRINT_FOLDER_SETTING)
            If String.IsNullOrEmpty(folder) Then folder = Path.Combine(Path.GetTempPath(), "POSPrintJobOrder")
            Directory.CreateDirectory(folder)
            Dim fileName As String = printTime.ToString("yyyyMMdd-HHmmss-fff", inv) & "_T" & header.TransactionID & "-" & header.ComputerID & _
                                     "_No" & printNo & "_P" & printerName & ".txt"
            File.WriteAllText(Path.Combine(folder, fileName), text.ToString(), New UTF8Encoding(False))

            If isRecordPrintNo Then
                Dim args As New SqlArgs
                SqlRun.Execute(objCnn, Nothing, "Insert INTO OrderPrintNoRecordFront(TransactionID, ComputerID, PrintNo, PrinterID, FrontFunctionID, FromComputerID, StaffID, " & _
                               "PrintDateTime, JobFileName) Values(" & args.Add(header.TransactionID) & ", " & args.Add(header.ComputerID) & ", " & args.Add(printNo) & ", " & _
                               args.Add(printerID) & ", " & args.Add(header.FrontFunctionID) & ", " & args.Add(header.FromComputerID) & ", " & args.Add(header.StaffID) & _
                               ", NOW(), " & args.Add(fileName) & ")", args)
            End If
            Return printNo
        End Function

#End Region

#Region "SQL"

        ''' <summary>
        ''' Order lines of a transaction with their product names, limited to orderIDs unless Nothing;
        ''' condition is fixed SQL text added to the Where. A catalogue line is stored with printer 0,
        ''' so it prints on its product's printers.
        ''' </summary>
        Private Function ListOrders(ByVal transID As Integer, ByVal transComID As Integer, ByVal orderIDs As List(Of Integer), ByVal condition As String) As DataTable
            Dim args As New SqlArgs
            Dim sql As String = "Select od.OrderDetailID, od.ProductID, od.Amount, od.Price, od.Comment, " & _
                                "IF(od.PrinterID IN ('', '0'), IFNULL(p.PrinterID, ''), od.PrinterID) As PrinterID, od.OrderStatusID, od.PrintStatus, " & _
                                "od.OrderComputerID, IF(od.ProductID = 0, od.OtherFoodName, p.ProductName) As ProductName " & _
                                "From OrderDetailFront od LEFT OUTER JOIN Products p ON p.ProductID = od.ProductID " & _
                                "Where od.TransactionID = " & args.Add(transID) & " AND od.ComputerID = " & args.Add(transComID) & " " & condition
            If orderIDs IsNot Nothing Then sql &= " AND od.OrderDetailID IN " & args.AddList(orderIDs.ToArray()) & " "
            Dim dt As DataTable = SqlRun.Query(objCnn, Nothing, sql & " Order By od.OrderDetailID", args)
            dt.Columns("Amount").ReadOnly = False
            dt.Columns("Comment").ReadOnly = False
            Return dt
        End Function

        ''' <summary>The whole numbers of a comma list such as "12, 15".</summary>
        Private Shared Function ParseIDList(ByVal text As String) As List(Of Integer)
            Dim ids As New List(Of Integer)
            If text Is Nothing Then Return ids
            For Each part As String In text.Split(","c)
                Dim id As Integer
                If Integer.TryParse(Trim(part), id) Then ids.Add(id)
            Next
            Return ids
        End Function

#End Region

    End Class

End Namespace
