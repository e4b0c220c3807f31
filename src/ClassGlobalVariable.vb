' Holds the database helper, MySQL connection and web-service flag that callers share, and builds
' the kitchen print-job object only when the computer property "PrintToKitchen" is nonzero.
' Otherwise clsPrintJobOrder stays Nothing, so any caller that prints job orders must check it
' first.
Imports FrontUtil.clsUtilData
Imports MySql.Data.MySqlClient

Friend Class ClassGlobalVariable

    Friend dtDisplayLang As New DataTable
    Friend POSDBUtil As POSMySQL.POSControl.CDBUtil
    Friend POSConn As MySqlConnection
    Friend clsPrintJobOrder As POSPrintJobOrder.POSPrintJobOrder

    Friend DefaultProductMainPrice As Integer = 1
    Friend isUseNPromotionVersion5 As Boolean = False
    Friend FromWebService As Boolean

    Public Sub New(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal conn As MySqlConnection, ByVal isFromWebService As Boolean)
        POSDBUtil = dbUtil
        POSConn = conn
        FromWebService = isFromWebService

        If POSComputerProperty("PrintToKitchen") <> 0 Then
            clsPrintJobOrder = New POSPrintJobOrder.POSPrintJobOrder(POSDBUtil, POSConn, isFromWebService)
        Else
            clsPrintJobOrder = Nothing
        End If

    End Sub

End Class
