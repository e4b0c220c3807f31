Imports POSTypeClass
Imports FrontUtil

Partial Module AddEditDeleteModule

    ''' <summary>
    ''' Collects from transDetail.OrderList the lines to delete for the given order IDs, each once
    ''' and in list order. Lines already voided are left out, and IDs not in the list are ignored,
    ''' so the list may come back empty. Unless isOnlyGivenOrder, the lines linked under a deleted
    ''' line (set components, flexible children, comments: iOrderLinkID) go with it, at any depth.
    ''' resultID is the number of lines collected. Always True.
    ''' </summary>
    Friend Function CheckAndGetDeleteOrderList(ByVal clsVariable As ClassGlobalVariable, ByVal deleteOrderID() As Integer, ByVal isOnlyGivenOrder As Boolean, _
                                               ByRef transDetail As Data_TransactionDetail, ByRef deleteOrderList As List(Of Data_OrderDetail), _
                                               ByRef resultID As Integer, ByRef resultText As String) As Boolean
        For Each orderID As Integer In deleteOrderID
            For Each order As Data_OrderDetail In transDetail.OrderList
                If order.iOrderID = orderID Then
                    AddOrderToDeleteList(transDetail, order, isOnlyGivenOrder, deleteOrderList)
                    Exit For
                End If
            Next
        Next
        resultID = deleteOrderList.Count
        resultText = ""
        Return True
    End Function

    Private Sub AddOrderToDeleteList(ByVal transDetail As Data_TransactionDetail, ByVal order As Data_OrderDetail, ByVal isOnlyGivenOrder As Boolean, ByVal deleteOrderList As List(Of Data_OrderDetail))
        If deleteOrderList.Contains(order) Then Exit Sub
        Select Case order.iOrderStatus
            Case EnumOrderStatus.VoidOrderBeforeSendToKitchen, EnumOrderStatus.VoidOrderAfterSendToKitchen
                Exit Sub
        End Select
        deleteOrderList.Add(order)
        If isOnlyGivenOrder = True Then Exit Sub
        For Each linkedOrder As Data_OrderDetail In transDetail.OrderList
            If linkedOrder.iOrderLinkID = order.iOrderID AndAlso linkedOrder.iOrderID <> order.iOrderID Then
                AddOrderToDeleteList(transDetail, linkedOrder, False, deleteOrderList)
            End If
        Next
    End Sub

End Module
