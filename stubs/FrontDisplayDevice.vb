' Plain stand-in for the maker's FrontDisplayDevice library, which drives the customer display (pole
' display / second screen) of the till. No such device can be had here, so the call shows nothing and
' returns: its callers need nothing back from it.

Namespace FrontDisplayDevice

    Public Class FrontDisplayDevice

        ''' <summary>
        ''' Shows an added product and the new grand total on the customer display. The device is
        ''' not present, so nothing is shown.
        ''' </summary>
        Public Shared Sub DisplayAddProductToDisplayDevice(ByVal productCode As String, ByVal productName As String, ByVal productAmount As Decimal, _
                                                           ByVal pricePerUnit As Decimal, ByVal grandTotalPrice As Decimal, ByVal vatType As Integer)
        End Sub

    End Class

End Namespace
