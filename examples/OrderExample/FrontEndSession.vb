Imports FrontUtil
Imports POSMySQL.POSControl
Imports POSTypeClass

''' <summary>
''' What the front-end program does before it calls POSManageOrderModule: open the connection, set
''' clsUtilData's session state from the database, and open a transaction row.
''' </summary>
Public Class FrontEndSession
    ''' <summary>
    ''' The caller hands this helper and Conn to POSManageOrderModule, so the library runs its
    ''' queries through the same helper and connection this session used to load its state.
    ''' </summary>
    Public ReadOnly DBUtil As New CDBUtil
    Public ReadOnly Conn As MySqlConnection

    ''' <summary>
    ''' The connection opens before LoadSessionState because every query there runs on Conn. Nothing
    ''' in this class closes it, so the caller must close it.
    ''' </summary>
    Public Sub New(ByVal connectionString As String, ByVal shopID As Integer, ByVal computerID As Integer, ByVal staffID As Integer)
        Conn = New MySqlConnection(connectionString)
        Conn.Open()
        LoadSessionState(shopID, computerID, staffID)
    End Sub

    ''' <summary>The rows of a query whose @id is the given value.</summary>
    Private Function List(ByVal sql As String, ByVal id As Integer) As DataTable
        ' Each query passed here must name its one parameter @id. The adapter runs on the already
        ' open Conn.
        Dim cmd As New MySqlCommand(sql, Conn)
        cmd.Parameters.AddWithValue("@id", id)
        Dim dt As New DataTable
        Dim adapter As New MySqlDataAdapter(cmd)
        adapter.Fill(dt)
        Return dt
    End Function

    ''' <summary>
    ''' Only the first row is taken, so the query must match at least one row. With none, Rows(0)
    ''' throws and the exception reaches the caller.
    ''' </summary>
    Private Function Row(ByVal sql As String, ByVal id As Integer) As DataRow
        Return List(sql, id).Rows(0)
    End Function

    ''' <summary>
    ''' LIMIT 0 returns no rows, so the table holds only the column schema of tableName. The name is
    ''' joined into the SQL text as it stands, so it must be a plain table name.
    ''' </summary>
    Private Function Fields(ByVal tableName As String) As DataTable
        Return DBUtil.List("SELECT * FROM " & tableName & " LIMIT 0", Conn)
    End Function

    ''' <summary>Shop, computer, staff, sale date, the property rows and the program property list.</summary>
    Public Sub LoadSessionState(ByVal shopID As Integer, ByVal computerID As Integer, ByVal staffID As Integer)
        ' These globals are set first because later code reads them, for example OpenTransaction
        ' reads POSComputerID and POSStaffData.
        clsUtilData.POSShopID = shopID
        clsUtilData.POSComputerID = computerID
        clsUtilData.POSCurrentDate = Date.Today
        clsUtilData.POSCurrentDateTime = Date.Now
        clsUtilData.POSStaffData = clsUtilData.RetrieveStaffDetail(DBUtil, Conn, staffID)
        ' Both property rows must exist for this shop and computer. Otherwise Row throws and the
        ' session is not built.
        clsUtilData.POSShopProperty = Row("SELECT * FROM ShopProperty WHERE ShopID = @id", shopID)
        clsUtilData.POSComputerProperty = Row("SELECT * FROM ComputerProperty WHERE ComputerID = @id", computerID)
        clsUtilData.POSProgramPropertyList = DBUtil.List("SELECT ProgramPropertyID, PropertyValue, PropertyTextValue FROM ProgramProperty", Conn)
        clsUtilData.POSShopSaleModeProperty = List("SELECT sm.*, ssm.* FROM ShopSaleMode ssm INNER JOIN SaleMode sm ON sm.SaleModeID = ssm.SaleMode WHERE ssm.ShopID = @id ORDER BY ssm.SaleMode", shopID)
        clsUtilData.POSKDSSaleModeProperty = List("SELECT SaleMode, InsertKDSWhenAddOrder FROM ShopSaleMode WHERE ShopID = @id", shopID)
        ' The language comes from clsUtilData.POSCurrentLangID, which this method does not set, so
        ' whatever value it already holds is used.
        POSLanguageFunction.POSLanguageTextData = List("SELECT PageID, TextID, LangText FROM LanguageText WHERE LangID = @id", clsUtilData.POSCurrentLangID)
        POSDBSQLFront.POSUtilSQL.LoadOtherIncomeSetting(DBUtil, Conn, shopID)

        ' This reads the row fetched above, so it must stay after that fetch. Each column's Object
        ' value is assigned straight to the matching global.
        Dim shop As DataRow = clsUtilData.POSShopProperty
        clsUtilData.POSShopVAT = shop("VATPercent")
        clsUtilData.POSServiceCharge = shop("ServiceChargePercent")
        clsUtilData.POSServiceChargeType = shop("ServiceChargeType")
        clsUtilData.POSNoDecimalDigitForCalculateVAT = shop("NoDecimalDigitForCalculateVAT")
        clsUtilData.POSNoDigitForRoundingDecimal = shop("NoDigitForRoundingDecimal")
        ' Each stored rounding code goes through SetRoundingTypeVariable, the same call
        ' AddInvoiceDetailProductForCAC makes on its rounding argument.
        clsUtilData.POSProductPriceRoundType = clsUtilData.SetRoundingTypeVariable(shop("ProductPriceRoundType"))
        clsUtilData.POSEachDiscountRoundType = clsUtilData.SetRoundingTypeVariable(shop("EachDiscountRoundType"))
        clsUtilData.POSDiscountRoundType = clsUtilData.SetRoundingTypeVariable(shop("DiscountRoundType"))
        clsUtilData.POSServiceChargeRoundType = clsUtilData.SetRoundingTypeVariable(shop("ServiceChargeRoundType"))
        clsUtilData.POSVATRoundType = clsUtilData.SetRoundingTypeVariable(shop("VATRoundType"))
        clsUtilData.POSTotalTransactionRoundType = clsUtilData.SetRoundingTypeVariable(shop("TotalTransactionRoundType"))

        ' The columns of the tables whose optional columns the library checks before it writes them.
        clsUtilData.dtOrderDetailField = Fields("OrderDetailFront")
        clsUtilData.dtOrderProductSetLinkField = Fields("OrderProductSetLinkDetailFront")
        clsUtilData.dtOrderTransactionField = Fields("OrderTransactionFront")
        clsUtilData.dtOtherIncomeField = Fields("OrderTransactionOtherIncomeDetailFront")
        clsUtilData.dtPayByVoucherField = Fields("PayByVoucherFront")
        clsUtilData.dtProductField = Fields("Products")
        clsUtilData.dtHistoryOfChangeDetailField = Fields("HistoryOfChangeDetail")
        clsUtilData.dtHistoryOfMoveOrderDetailField = Fields("HistoryOfMoveOrderDetail")
        pRoMiSeUtil.pRoMiSeUtil.dtSCDDiscountOrderDetailField = Fields("SCDDiscount_OrderDetail")
    End Sub

    ''' <summary>Opens a new transaction row of this computer and returns it as the library's transaction detail.</summary>
    Public Function OpenTransaction(ByVal saleMode As Integer) As Data_TransactionDetail
        Dim transDetail As New Data_TransactionDetail
        ' The new ID is this computer's highest TransactionID plus one. For example, a highest of
        ' 41 gives 42, and a computer with no rows gets 1 through COALESCE.
        Dim cmd As New MySqlCommand("SELECT COALESCE(MAX(TransactionID), 0) + 1 FROM OrderTransactionFront WHERE ComputerID = @com", Conn)
        cmd.Parameters.AddWithValue("@com", clsUtilData.POSComputerID)
        transDetail.TransactionID = CInt(cmd.ExecuteScalar())
        transDetail.ComputerID = clsUtilData.POSComputerID
        transDetail.SaleMode = saleMode
        ' SaleDate is the date captured when session state was loaded, not the date at the time of
        ' the call, while OpenTime is the current clock.
        transDetail.SaleDate = clsUtilData.POSCurrentDate
        transDetail.OpenTime = Date.Now
        ' These in-memory 1s match the literal 1s that the INSERT writes for NoCustomer and
        ' TransactionStatusID.
        transDetail.NoCustomer = 1
        transDetail.TransactionStatus = 1
        cmd = New MySqlCommand("INSERT INTO OrderTransactionFront(TransactionID, ComputerID, ShopID, SaleDate, SaleMode, NoCustomer, NoCustomerWhenOpen, OpenTime, OpenStaffID, " &
                               "TransactionStatusID, VATPercent, ServiceChargePercent, CalculateProductFromMainPrice) VALUES (@id, @com, @shop, @date, @mode, 1, 1, @open, @staff, 1, @vat, @sc, 1)", Conn)
        cmd.Parameters.AddWithValue("@id", transDetail.TransactionID)
        cmd.Parameters.AddWithValue("@com", transDetail.ComputerID)
        cmd.Parameters.AddWithValue("@shop", clsUtilData.POSShopID)
        cmd.Parameters.AddWithValue("@date", transDetail.SaleDate)
        cmd.Parameters.AddWithValue("@mode", saleMode)
        cmd.Parameters.AddWithValue("@open", transDetail.OpenTime)
        cmd.Parameters.AddWithValue("@staff", clsUtilData.POSStaffData.iStaffID)
        ' The VAT and service charge percents are copied from the shop settings when the
        ' transaction opens, so LoadSessionState must run first, which the constructor ensures.
        cmd.Parameters.AddWithValue("@vat", clsUtilData.POSShopVAT)
        cmd.Parameters.AddWithValue("@sc", clsUtilData.POSServiceCharge)
        cmd.ExecuteNonQuery()
        Return transDetail
    End Function

    ''' <summary>
    ''' Adds the first product that the code finds, with the product row's own VAT type, printer and
    ''' service charge, as the front end's product button does. Returns False when nothing is found.
    ''' </summary>
    Public Function AddProductByCode(ByVal orderModule As POSManageOrderModule.POSManageOrderModule, ByVal productCode As String, ByVal amount As Decimal,
                                     ByVal transDetail As Data_TransactionDetail, ByRef resultText As String) As Boolean
        Dim found As New List(Of Data_SearchProductDetail)
        ' A False result means the search itself failed, and resultText already holds its message.
        If orderModule.SearchProductBarCode(productCode, transDetail.SaleMode, True, found, resultText) = False Then Return False
        ' The search can succeed and still find nothing, which is reported here instead.
        If found.Count = 0 Then
            resultText = "No product found for code " & productCode
            Return False
        End If
        ' Only the first match is used. Its full Products row is read by the ProductID from the
        ' search, so the add call gets the set, VAT, printer and stock columns.
        Dim product As DataRow = Row("SELECT * FROM Products WHERE ProductID = @id", found(0).ProductID)
        ' The DataRow values are passed as Object and converted to the parameter types by the
        ' call. The enable and expire window is built from the same row. The call's result and
        ' resultText are returned unchanged.
        Return orderModule.AddNewProductProcess(0, 0, 0, transDetail.SaleMode, product("ProductSet"), product("ProductID"), product("ProductCode"), product("ProductName"),
                                                product("ProductName"), product("VATType"), amount, product("DurationTime"), product("HasServiceCharge"), product("PrinterID"),
                                                product("IsOutOfStock"), ProductEnableExpireForAdd_Data.NewProductEnableExpireTime(product), True, transDetail, resultText)
    End Function
End Class
