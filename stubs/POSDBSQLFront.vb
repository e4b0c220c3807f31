' Small working replacement for the maker's front-end data-access library POSDBSQLFront, which is not to be
' had: POSProductSQL, POSManageTransaction, POSManageTransactionHistory, POSMemberStaff, POSOrderMySQL,
' POSDiscountMySQL, POSUtilSQL and POSManagePriceAndDiscountSQL. Each function runs real SQL (values bound as
' MySqlParameters) on the caller's MySqlConnection and MySqlTransaction, on the tables of src/sql/schema.sql.
Imports MySql.Data.MySqlClient
Imports POSMySQL
Imports POSMySQL.POSControl

Namespace POSDBSQLFront

#Region "POSUtilSQL"
    ''' <summary>
    ''' Server time, the error log and the global settings that the order module reads.
    ''' </summary>
    Public Class POSUtilSQL
        ''' <summary>Package detail status: the voucher of the package has been used.</summary>
        Public Const POSMemberPromotionPackageStatusIsUse As Integer = 1
        ''' <summary>Package detail status: the voucher of the package is still free.</summary>
        Public Const POSMemberPromotionPackageStatusNotUse As Integer = 0

        ''' <summary>Seats are chosen when ordering (set by the front end from its settings).</summary>
        Public Shared POSAssignSeatWhenOrder As Boolean = False
        ''' <summary>Group numbers are chosen when ordering (set by the front end from its settings).</summary>
        Public Shared POSAssignGroupNoWhenOrder As Boolean = False
        ''' <summary>Non-zero when job orders are kept in the database.</summary>
        Public Shared POSJobOrderToDBFeature As Integer = 0
        ''' <summary>The other income types of the shop (rows of OtherIncomeType); empty until loaded by LoadOtherIncomeSetting.</summary>
        Public Shared POSOtherIncomeSetting As DataTable = NewOtherIncomeSettingTable()

        Private Shared Function NewOtherIncomeSettingTable() As DataTable
            Dim dt As New DataTable
            For Each name As String In New String() {"IncomeTypeID", "IncomeCode", "IncomeName", "DisplayName", "IsDefaultIncome", "ForPayTypeID", "SaleMode", _
                                                     "CalculateIncludeServiceCharge", "NotCalculateWhenOverPrice", "AmountOrPercent", "IncomeAmount", "IncomePercent", "VATType"}
                dt.Columns.Add(name)
            Next
            Return dt
        End Function

        ''' <summary>Reads the active other income types of a shop into POSOtherIncomeSetting.</summary>
        Public Shared Sub LoadOtherIncomeSetting(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal shopID As Integer)
            Dim args As New SqlArgs
            POSOtherIncomeSetting = SqlRun.Query(objCnn, Nothing, "Select * From OtherIncomeType Where Deleted = 0 AND Activated = 1 AND (ShopID = 0 OR ShopID = " & _
                                                 args.Add(shopID) & ") Order By IncomeOrdering, IncomeTypeID", args)
        End Sub

        ''' <summary>Returns the date and time of the database server.</summary>
        Public Shared Function GetServerCurrentDateTime(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection) As Date
            Return CDate(SqlRun.Scalar(objCnn, Nothing, "Select Now()", Nothing))
        End Function

        ''' <summary>Writes one error text into the error log table.</summary>
        Public Shared Sub InsertErrorDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal errorText As String)
            Dim args As New SqlArgs
            SqlRun.Execute(objCnn, Nothing, "Insert INTO ErrorDetail(ErrorDateTime, ErrorText) Values(Now(), " & args.Add(errorText) & ")", args)
        End Sub

        ''' <summary>True when the field table (columns of a database table) has this field.</summary>
        Public Shared Function IsFieldNameExist(ByVal dtField As DataTable, ByVal fieldName As String) As Boolean
            If dtField Is Nothing Then Return False
            Return dtField.Columns.Contains(fieldName)
        End Function
    End Class
#End Region

#Region "POSManagePriceAndDiscountSQL"
    ''' <summary>
    ''' The calculation rows of order prices and discounts.
    ''' </summary>
    Public Class POSManagePriceAndDiscountSQL
        ''' <summary>
        ''' Deletes the calculation rows of a transaction, or only those of the comma-separated orders
        ''' in strOrderID when it is not empty.
        ''' </summary>
        Public Shared Sub DeleteCalculatePrice(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal strOrderID As String)
            Dim args As New SqlArgs
            Dim sql As String = "Delete From OrderDetailPriceCalculateTemp Where TransactionID = " & args.Add(transID) & " AND ComputerID = " & args.Add(transComID)
            If strOrderID <> "" Then sql &= " AND OrderID IN " & args.AddList(strOrderID)
            SqlRun.Execute(objCnn, Nothing, sql, args)
        End Sub
    End Class
#End Region

#Region "POSMemberStaff"
    ''' <summary>
    ''' Member and staff look-ups.
    ''' </summary>
    Public Class POSMemberStaff
        ''' <summary>Returns the member row (with its group) of a member ID.</summary>
        Public Shared Function GetMemberDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal memberID As Integer) As DataTable
            Dim args As New SqlArgs
            Return SqlRun.Query(objCnn, Nothing, "Select m.*, mg.MemberGroupName From Members m LEFT OUTER JOIN MemberGroup mg ON m.MemberGroupID = mg.MemberGroupID " & _
                                "Where m.Deleted = 0 AND m.MemberID = " & args.Add(memberID), args)
        End Function

        ''' <summary>Returns the staff row (with its role) of a staff ID.</summary>
        Public Shared Function GetStaffDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffID As Integer) As DataTable
            Dim args As New SqlArgs
            Return SqlRun.Query(objCnn, Nothing, "Select s.*, sr.StaffRoleName From Staffs s LEFT OUTER JOIN StaffRole sr ON s.StaffRoleID = sr.StaffRoleID " & _
                                "Where s.Deleted = 0 AND s.StaffID = " & args.Add(staffID), args)
        End Function

        ''' <summary>Returns the staff row (with its role) of a staff code.</summary>
        Public Shared Function GetStaffDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffCode As String) As DataTable
            Dim args As New SqlArgs
            Return SqlRun.Query(objCnn, Nothing, "Select s.*, sr.StaffRoleName From Staffs s LEFT OUTER JOIN StaffRole sr ON s.StaffRoleID = sr.StaffRoleID " & _
                                "Where s.Deleted = 0 AND s.StaffCode = " & args.Add(staffCode), args)
        End Function

        ''' <summary>Returns the group name of a member, or "" when there is none.</summary>
        Public Shared Function GetMemberGroupNameFromMemberID(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal memberID As Integer) As String
            Dim args As New SqlArgs
            Dim value As Object = SqlRun.Scalar(objCnn, Nothing, "Select mg.MemberGroupName From Members m, MemberGroup mg Where m.MemberGroupID = mg.MemberGroupID AND m.MemberID = " & args.Add(memberID), args)
            If value Is Nothing Then Return ""
            Return CStr(value)
        End Function

        ''' <summary>Returns the role name of a staff, or "" when there is none.</summary>
        Public Shared Function GetStaffRoleNameFromStaffID(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffID As Integer) As String
            Dim args As New SqlArgs
            Dim value As Object = SqlRun.Scalar(objCnn, Nothing, "Select sr.StaffRoleName From Staffs s, StaffRole sr Where s.StaffRoleID = sr.StaffRoleID AND s.StaffID = " & args.Add(staffID), args)
            If value Is Nothing Then Return ""
            Return CStr(value)
        End Function
    End Class
#End Region

#Region "POSProductSQL"
    ''' <summary>
    ''' Product, product set, flexible set, price and stock look-ups.
    ''' </summary>
    Public Class POSProductSQL
        ''' <summary>ProductSetType values of flexible set products whose parts are ordered as separate lines.</summary>
        Public Enum ProductSetTypeID
            ProductFlexibleSetSeparate = 6
            OrderFlexibleSetSeparate = 7
        End Enum

        ''' <summary>VAT of a price that excludes VAT, at vatPercent.</summary>
        Public Shared Function CalculateProductVAT(ByVal priceExcludeVAT As Decimal, ByVal vatPercent As Decimal) As Decimal
            Return Math.Round(priceExcludeVAT * vatPercent / 100D, 2, MidpointRounding.AwayFromZero)
        End Function

        ''' <summary>SQL text for the department name column (alias pd) in a language; empty names fall back to ProductDeptName.</summary>
        Public Shared Function StringForProductDeptNameInSQLStatement(ByVal langID As Integer) As String
            Select Case langID
                Case 1, 2, 3
                    Dim col As String = "pd.ProductDeptName" & langID
                    Return "If((" & col & " = '' OR " & col & " IS NULL), pd.ProductDeptName, " & col & ")"
                Case Else
                    Return "pd.ProductDeptName"
            End Select
        End Function

        ''' <summary>Returns the product groups linked to a shop (product level) as "1, 2, 3", or "" when none is linked.</summary>
        Public Shared Function GetProductGroupFromProductLevelLinkGroup(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal productLevelID As Integer) As String
            Dim args As New SqlArgs
            Dim dt As DataTable = SqlRun.Query(objCnn, Nothing, "Select ProductGroupID From ProductLevelLinkGroup Where ProductLevelID = " & args.Add(productLevelID) & " Order By ProductGroupID", args)
            Dim ids As New List(Of String)
            For Each r As DataRow In dt.Rows
                ids.Add(CStr(r("ProductGroupID")))
            Next
            Return String.Join(", ", ids)
        End Function

        ''' <summary>Adds the product-group condition of a shop (linked groups, or the groups of the level) to a query on alias pg.</summary>
        Private Shared Function ShopGroupCondition(ByVal objCnn As MySqlConnection, ByVal shopID As Integer, ByVal args As SqlArgs) As String
            Dim groups As String = GetProductGroupFromProductLevelLinkGroup(Nothing, objCnn, shopID)
            If groups = "" Then Return " AND pg.ProductLevelID = " & args.Add(shopID) & " "
            Return " AND pg.ProductGroupID IN " & args.AddList(groups) & " "
        End Function

        ''' <summary>Returns the product row.</summary>
        Public Shared Function GetProductDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal productID As Integer) As DataTable
            Dim args As New SqlArgs
            Return SqlRun.Query(objCnn, Nothing, "Select p.* From Products p Where p.ProductID = " & args.Add(productID), args)
        End Function

        ''' <summary>Returns the product rows of a comma-separated list of product IDs.</summary>
        Public Shared Function GetGroupOfProductDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal groupOfProductID As String) As DataTable
            Dim args As New SqlArgs
            Return SqlRun.Query(objCnn, Nothing, "Select p.* From Products p Where p.ProductID IN " & args.AddList(groupOfProductID) & " Order By p.ProductID", args)
        End Function

        ''' <summary>Returns the prices of a product in a sale mode valid on a date, the main price first.</summary>
        Public Shared Function GetProductPrice(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal productID As Integer, ByVal saleMode As Integer, ByVal saleDate As String) As DataTable
            Dim args As New SqlArgs
            Dim d As String = args.Add(SqlRun.DateValue(saleDate))
            Return SqlRun.Query(objCnn, Nothing, "Select pp.* From ProductPrice pp Where pp.ProductID = " & args.Add(productID) & " AND pp.SaleMode = " & args.Add(saleMode) & _
                                " AND pp.FromDate <= " & d & " AND (pp.ToDate >= " & d & " OR pp.ToDate IS NULL) Order By pp.MainPrice DESC, pp.FromDate DESC", args)
        End Function

        ''' <summary>Returns the product with its main price in a sale mode valid on a date; no row when it has none.</summary>
        Public Shared Function GetProductMainPrice(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal productID As Integer, ByVal saleMode As Integer, ByVal saleDate As String) As DataTable
            Dim args As New SqlArgs
            Dim d As String = args.Add(SqlRun.DateValue(saleDate))
            Return SqlRun.Query(objCnn, Nothing, "Select p.*, pp.ProductPrice, pp.SaleMode From Products p, ProductPrice pp Where p.ProductID = pp.ProductID AND p.ProductID = " & args.Add(productID) & _
                                " AND pp.SaleMode = " & args.Add(saleMode) & " AND pp.MainPrice = 1 AND pp.FromDate <= " & d & " AND (pp.ToDate >= " & d & " OR pp.ToDate IS NULL) " & _
                                "Order By pp.FromDate DESC", args)
        End Function

        ''' <summary>Returns the products in a product set (ProductID, ProductAmount, ProductSet, ProductPrice: main price in the sale mode or null, ...) valid on a date.</summary>
        Public Shared Function GetProductInProductSet(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal productSetID As Integer, ByVal saleDate As Date, ByVal saleMode As Integer) As DataTable
            Dim args As New SqlArgs
            Dim d As String = args.Add(saleDate.Date)
            Return SqlRun.Query(objCnn, Nothing, "Select p.ProductID, p.ProductCode, p.ProductName, p.ProductName1, p.ProductName2, p.ProductName3, p.ProductSet, p.VATType, p.PrinterID, " & _
                                "p.LimitDiscountPercent, p.LimitDiscountAmount, pc.MaterialAmount as ProductAmount, pcg.PGroupID, pcg.SetGroupNo, " & _
                                "(Select pp.ProductPrice From ProductPrice pp Where pp.ProductID = p.ProductID AND pp.SaleMode = pcg.SaleMode AND pp.MainPrice = 1 AND pp.FromDate <= " & d & _
                                " AND (pp.ToDate >= " & d & " OR pp.ToDate IS NULL) Order By pp.FromDate DESC Limit 1) as ProductPrice " & _
                                "From PComponentGroup pcg, ProductComponent pc, Products p Where pcg.ProductID = " & args.Add(productSetID) & " AND pcg.SaleMode = " & args.Add(saleMode) & _
                                " AND pcg.PGroupID = pc.PGroupID AND pcg.ProductID = pc.ProductID AND pcg.SaleMode = pc.SaleMode AND pc.MaterialID = p.ProductID AND p.Deleted = 0 " & _
                                " AND pcg.StartDate <= " & d & " AND (pcg.EndDate IS NULL OR pcg.EndDate >= " & d & ") Order By pcg.SetGroupNo, pc.PComponentID", args)
        End Function

        ''' <summary>Returns the groups of a flexible set product (PGroupID, SetGroupNo, SetGroupName, SaleMode, RequireAddAmountForProduct) valid on a date.</summary>
        Public Shared Function GetGroupOfFlexible(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal productID As Integer, ByVal saleDate As Date, ByVal saleMode As Integer) As DataTable
            Dim args As New SqlArgs
            Dim d As String = args.Add(saleDate.Date)
            Return SqlRun.Query(objCnn, Nothing, "Select pcg.PGroupID, pcg.ProductID, pcg.SaleMode, pcg.SetGroupNo, pcg.SetGroupName, pcg.RequireAddAmountForProduct From PComponentGroup pcg " & _
                                "Where pcg.ProductID = " & args.Add(productID) & " AND pcg.SaleMode = " & args.Add(saleMode) & " AND pcg.StartDate <= " & d & _
                                " AND (pcg.EndDate IS NULL OR pcg.EndDate >= " & d & ") Order By pcg.SetGroupNo, pcg.PGroupID", args)
        End Function

        Private Shared Function ProductInFlexibleSQL(ByVal pGroupID As Integer, ByVal productID As Integer, ByVal saleDate As Date, ByVal saleMode As Integer, ByVal args As SqlArgs) As String
            Dim d As String = args.Add(saleDate.Date)
            Return "Select p.ProductID, p.ProductCode, p.ProductName, p.ProductName1, p.ProductName2, p.ProductName3, p.ProductSet, p.VATType, p.HasServiceCharge, p.PrinterID, " & _
                   " p.IsOutOfStock, p.ButtonColorCode, p.ProductPictureClient, pc.MaterialAmount as ProductAmount, pc.FlexibleProductPrice, pc.FlexibleIncludePrice, pc.ShowOnOrder, " & _
                   " IfNull(NullIf(pc.ButtonOrder, 0), 100000) as ButtonOrder, pcg.SaleMode, " & _
                   " (Select pp.ProductPrice From ProductPrice pp Where pp.ProductID = p.ProductID AND pp.SaleMode = pcg.SaleMode AND pp.MainPrice = 1 AND pp.FromDate <= " & d & _
                   "   AND (pp.ToDate >= " & d & " OR pp.ToDate IS NULL) Order By pp.FromDate DESC Limit 1) as ProductPrice " & _
                   "From PComponentGroup pcg, ProductComponent pc, Products p Where pcg.PGroupID = " & args.Add(pGroupID) & " AND pcg.ProductID = " & args.Add(productID) & _
                   " AND pcg.SaleMode = " & args.Add(saleMode) & " AND pcg.PGroupID = pc.PGroupID AND pcg.ProductID = pc.ProductID AND pcg.SaleMode = pc.SaleMode " & _
                   " AND pc.MaterialID = p.ProductID AND p.Deleted = 0 "
        End Function

        ''' <summary>Returns the products to choose from in one group of a flexible set, in component order.</summary>
        Public Shared Function GetProductInFlexible(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal pGroupID As Integer, ByVal productID As Integer, ByVal saleDate As Date, ByVal saleMode As Integer) As DataTable
            Dim args As New SqlArgs
            Return SqlRun.Query(objCnn, Nothing, ProductInFlexibleSQL(pGroupID, productID, saleDate, saleMode, args) & "Order By pc.PComponentID", args)
        End Function

        ''' <summary>Returns the products of one group of a flexible set in button order (ButtonOrder; 100000 when the button has no place).</summary>
        Public Shared Function GetProductInFlexibleFavoriteForm(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal pGroupID As Integer, ByVal productID As Integer, ByVal saleDate As Date, ByVal saleMode As Integer) As DataTable
            Dim args As New SqlArgs
            Return SqlRun.Query(objCnn, Nothing, ProductInFlexibleSQL(pGroupID, productID, saleDate, saleMode, args) & "Order By ButtonOrder, pc.PComponentID", args)
        End Function

        ''' <summary>Returns the component groups of a product (PGroupID, SetGroupNo, ...).</summary>
        Public Shared Function GetProductPComponentGroup(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal productID As Integer) As DataTable
            Dim args As New SqlArgs
            Return SqlRun.Query(objCnn, objTrans, "Select * From PComponentGroup Where ProductID = " & args.Add(productID) & " AND (EndDate IS NULL OR EndDate >= CurDate()) Order By SetGroupNo, PGroupID", args)
        End Function

        ''' <summary>Returns the count-down stock (ProductID, ProductName, CurrentStock) of a comma-separated list of products in a shop.</summary>
        Public Shared Function GetCurrentOutOfStockProduct(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal groupOfProductID As String, ByVal shopID As Integer) As DataTable
            Dim args As New SqlArgs
            Return SqlRun.Query(objCnn, Nothing, "Select s.ProductID, p.ProductName, s.CurrentStock From ProductCurrentStock s, Products p Where s.ProductID = p.ProductID AND s.ShopID = " & _
                                args.Add(shopID) & " AND s.ProductID IN " & args.AddList(groupOfProductID), args)
        End Function

        ''' <summary>Saves the count-down stock of a product in a shop.</summary>
        Public Shared Sub UpdateOutOfStockProduct(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal productID As Integer, ByVal shopID As Integer, _
                                                  ByVal currentStock As Decimal, ByVal updateDate As String, ByVal updateStaffID As Integer)
            Dim args As New SqlArgs
            Dim sql As String = "Insert INTO ProductCurrentStock(ProductID, ShopID, CurrentStock, UpdateDate, UpdateStaffID) Values(" & args.Add(productID) & ", " & args.Add(shopID) & ", " & _
                                args.Add(currentStock) & ", " & args.Add(SqlRun.DateValue(updateDate)) & ", " & args.Add(updateStaffID) & ") " & _
                                "ON DUPLICATE KEY UPDATE CurrentStock = Values(CurrentStock), UpdateDate = Values(UpdateDate), UpdateStaffID = Values(UpdateStaffID)"
            SqlRun.Execute(objCnn, objTrans, sql, args)
        End Sub

        ''' <summary>
        ''' Returns the product groups (GroupID, GroupCode, GroupName) of the shop that the computer sells for
        ''' (its ComputerAccess level, or shopID when it has none), ordered by orderBy ("GroupCode", "GroupName") or by group order.
        ''' </summary>
        Public Shared Function ListProductGroup(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal shopID As Integer, ByVal computerID As Integer, ByVal orderBy As String) As DataTable
            Dim args As New SqlArgs
            Dim level As Object = SqlRun.Scalar(objCnn, Nothing, "Select ProductLevelID From ComputerAccess Where ComputerID = " & args.Add(computerID) & " Order By ProductLevelID Limit 1", args)
            If level IsNot Nothing Then shopID = CInt(level)
            args = New SqlArgs
            Dim sql As String = "Select pg.ProductGroupID as GroupID, pg.ProductGroupCode as GroupCode, pg.ProductGroupName as GroupName From ProductGroup pg Where pg.Deleted = 0 " & _
                                ShopGroupCondition(objCnn, shopID, args)
            Select Case orderBy.Trim().ToLowerInvariant()
                Case "groupcode"
                    sql &= "Order By pg.ProductGroupCode"
                Case "groupname"
                    sql &= "Order By pg.ProductGroupName"
                Case Else
                    sql &= "Order By pg.ProductGroupOrdering, pg.ProductGroupName"
            End Select
            Return SqlRun.Query(objCnn, Nothing, sql, args)
        End Function

        Private Shared Function SearchSQL(ByVal objCnn As MySqlConnection, ByVal shopID As Integer, ByVal saleDate As String, ByVal saleMode As Integer, ByVal displayParam As String, ByVal args As SqlArgs) As String
            Dim d As String = args.Add(SqlRun.DateValue(saleDate))
            Dim sql As String = "Select p.ProductID, p.ProductCode, p.ProductBarCode, p.ProductName, p.ProductSet, p.IsOutOfStock, p.ProductEnableDateTime, p.ProductExpireDateTime, " & _
                                " (Select pp.ProductPrice From ProductPrice pp Where pp.ProductID = p.ProductID AND pp.SaleMode IN (" & args.Add(saleMode) & ", 1) AND pp.MainPrice = 1 " & _
                                "   AND pp.FromDate <= " & d & " AND (pp.ToDate >= " & d & " OR pp.ToDate IS NULL) Order By (pp.SaleMode = 1), pp.FromDate DESC Limit 1) as ProductPrice " & _
                                "From Products p, ProductDept pd, ProductGroup pg Where p.ProductDeptID = pd.ProductDeptID AND pd.ProductGroupID = pg.ProductGroupID " & _
                                " AND p.SaleMode" & saleMode & " = 1 AND p.Deleted = 0 AND pd.Deleted = 0 AND pg.Deleted = 0 AND (p.ProductExpireDateTime IS NULL OR p.ProductExpireDateTime >= " & d & ") " & _
                                ShopGroupCondition(objCnn, shopID, args)
            If displayParam <> "" Then sql &= " AND p.ProductSet IN " & args.AddList(displayParam) & " "
            Return sql
        End Function

        Private Shared Function UnescapeSQLText(ByVal text As String) As String
            Return text.Replace("''", "'").Replace("\\", "\")
        End Function

        ''' <summary>
        ''' Finds the products of the shop sold in the sale mode whose code or bar code is the searched code (exactOnly), or
        ''' starts with it, with their main price in the sale mode.
        ''' </summary>
        Public Shared Function SearchProductByCode(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal searchCode As String, ByVal shopID As Integer, ByVal saleDate As String, _
                                                   ByVal isDisplayPrice As Boolean, ByVal saleMode As Integer, ByVal displayParam As String, ByVal exactOnly As Boolean) As DataTable
            Dim args As New SqlArgs
            Dim sql As String = SearchSQL(objCnn, shopID, saleDate, saleMode, displayParam, args)
            Dim code As String = UnescapeSQLText(searchCode)
            If exactOnly Then
                sql &= " AND (p.ProductCode = " & args.Add(code) & " OR p.ProductBarCode = " & args.Add(code) & ") "
            Else
                sql &= " AND (p.ProductCode LIKE " & args.Add(code & "%") & " OR p.ProductBarCode LIKE " & args.Add(code & "%") & ") "
            End If
            Return SqlRun.Query(objCnn, Nothing, sql & "Order By p.ProductOrdering, p.ProductName", args)
        End Function

        ''' <summary>
        ''' Finds the products of the shop sold in the sale mode whose code, bar code or name contains the searched word, with
        ''' their main price in the sale mode. With isUsePromotionCode the products of the promotion whose
        ''' code is promotionCode are found too; displayProductQuantity adds the stock left to the name.
        ''' </summary>
        Public Shared Function SearchProductByCodeAndName(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal searchWord As String, ByVal shopID As Integer, ByVal saleDate As String, _
                                                          ByVal isDisplayPrice As Boolean, ByVal saleMode As Integer, ByVal displayParam As String, ByVal promotionCode As String, _
                                                          ByVal isUsePromotionCode As Boolean, ByVal displayProductQuantity As Boolean) As DataTable
            Dim args As New SqlArgs
            Dim sql As String = SearchSQL(objCnn, shopID, saleDate, saleMode, displayParam, args)
            Dim likeText As String = args.Add("%" & UnescapeSQLText(searchWord) & "%")
            Dim condition As String = "p.ProductCode LIKE " & likeText & " OR p.ProductBarCode LIKE " & likeText & " OR p.ProductName LIKE " & likeText
            If isUsePromotionCode AndAlso promotionCode <> "" AndAlso String.Equals(UnescapeSQLText(searchWord), promotionCode, StringComparison.OrdinalIgnoreCase) Then
                condition &= " OR p.ProductID IN (Select pp2.ProductID From PromotionProducts pp2, PromotionPriceGroup ppg2 Where pp2.PriceGroupID = ppg2.PriceGroupID AND ppg2.PromotionCode = " & args.Add(promotionCode) & ")"
            End If
            Dim dt As DataTable = SqlRun.Query(objCnn, Nothing, sql & " AND (" & condition & ") Order By p.ProductOrdering, p.ProductName", args)
            If displayProductQuantity AndAlso dt.Rows.Count > 0 Then
                ' The count-down stock left is shown after the name, e.g. "Tea(5)".
                Dim ids As New List(Of String)
                For Each r As DataRow In dt.Rows
                    ids.Add(CStr(r("ProductID")))
                Next
                Dim stock As DataTable = GetCurrentOutOfStockProduct(dbUtil, objCnn, String.Join(", ", ids), shopID)
                For Each r As DataRow In dt.Rows
                    Dim found() As DataRow = stock.Select("ProductID = " & CStr(r("ProductID")))
                    If found.Length > 0 AndAlso Not IsDBNull(found(0)("CurrentStock")) Then
                        r("ProductName") = CStr(r("ProductName")) & "(" & Format(found(0)("CurrentStock"), "0.##") & ")"
                    End If
                Next
            End If
            Return dt
        End Function
    End Class
#End Region


#Region "POSManageTransaction"
    ''' <summary>
    ''' Transactions and their order lines: new order IDs, copies, names, customers, seats and order read-backs.
    ''' </summary>
    Public Class POSManageTransaction
        ''' <summary>Default values of the shop properties read through the program property list.</summary>
        Public Enum POSShopPropertyDefaultValue
            CheckProductInTransaction = 0
        End Enum

        Private Shared Function OrderTable(ByVal isFrontTable As Boolean) As String
            If isFrontTable Then Return "OrderDetailFront"
            Return "OrderDetail"
        End Function

        Private Shared Function TransactionTable(ByVal isFrontTable As Boolean) As String
            If isFrontTable Then Return "OrderTransactionFront"
            Return "OrderTransaction"
        End Function

        ''' <summary>SQL text of the product name column (alias p) in a language; empty names fall back to ProductName.</summary>
        Friend Shared Function ProductNameColumn(ByVal langID As Integer) As String
            Select Case langID
                Case 1, 2, 3
                    Dim col As String = "p.ProductName" & langID
                    Return "If((" & col & " = '' OR " & col & " IS NULL), p.ProductName, " & col & ")"
                Case Else
                    Return "p.ProductName"
            End Select
        End Function

        ''' <summary>Returns the next free order ID of a transaction (the highest ID plus one).</summary>
        Public Shared Function GetNewOrderID(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal transID As Integer, ByVal transComID As Integer) As Integer
            Dim args As New SqlArgs
            Dim value As Object = SqlRun.Scalar(objCnn, objTrans, "Select Max(OrderDetailID) From OrderDetailFront Where TransactionID = " & args.Add(transID) & _
                                                " AND ComputerID = " & args.Add(transComID), args)
            If value Is Nothing Then Return 1
            Return CInt(value) + 1
        End Function

        ''' <summary>
        ''' Copies one order line (every column) to a new order ID of the target transaction with the given
        ''' amount, ordering staff, computer and time (SQL text), and returns the new order ID.
        ''' </summary>
        Public Shared Function CopyOrderDetailToNewOrderDetailFront(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, _
                                                                    ByVal fromTransID As Integer, ByVal fromComID As Integer, ByVal fromOrderID As Integer, _
                                                                    ByVal toTransID As Integer, ByVal toComID As Integer, ByVal amount As Decimal, _
                                                                    ByVal orderStaffID As Integer, ByVal orderComID As Integer, ByVal orderTime As String) As Integer
            Dim newOrderID As Integer = GetNewOrderID(dbUtil, objCnn, objTrans, toTransID, toComID)
            Dim args As New SqlArgs
            SqlRun.Execute(objCnn, objTrans, "Drop Temporary Table If Exists CopyOrderDetailTemp", Nothing)
            SqlRun.Execute(objCnn, objTrans, "Create Temporary Table CopyOrderDetailTemp Select * From OrderDetailFront Where TransactionID = " & args.Add(fromTransID) & _
                           " AND ComputerID = " & args.Add(fromComID) & " AND OrderDetailID = " & args.Add(fromOrderID), args)
            args = New SqlArgs
            SqlRun.Execute(objCnn, objTrans, "Update CopyOrderDetailTemp Set TransactionID = " & args.Add(toTransID) & ", ComputerID = " & args.Add(toComID) & _
                           ", OrderDetailID = " & args.Add(newOrderID) & ", Amount = " & args.Add(amount) & ", OrderStaffID = " & args.Add(orderStaffID) & _
                           ", OrderComputerID = " & args.Add(orderComID) & ", SubmitOrderDateTime = " & args.Add(SqlRun.DateValue(orderTime)), args)
            SqlRun.Execute(objCnn, objTrans, "Insert INTO OrderDetailFront Select * From CopyOrderDetailTemp", Nothing)
            SqlRun.Execute(objCnn, objTrans, "Drop Temporary Table If Exists CopyOrderDetailTemp", Nothing)
            Return newOrderID
        End Function

        ''' <summary>Returns the transaction row from the front tables (isFrontTable) or from the completed ones.</summary>
        Public Shared Function GetTransactionDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal isFrontTable As Boolean) As DataTable
            Dim args As New SqlArgs
            Return SqlRun.Query(objCnn, Nothing, "Select * From " & TransactionTable(isFrontTable) & " Where TransactionID = " & args.Add(transID) & " AND ComputerID = " & args.Add(transComID), args)
        End Function

        ''' <summary>Returns the name of a transaction, or "".</summary>
        Public Shared Function GetTransactionName(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As String
            Dim args As New SqlArgs
            Dim value As Object = SqlRun.Scalar(objCnn, Nothing, "Select TransactionName From OrderTransactionFront Where TransactionID = " & args.Add(transID) & " AND ComputerID = " & args.Add(transComID), args)
            If value Is Nothing Then Return ""
            Return CStr(value)
        End Function

        ''' <summary>Returns TransactionName, NoCustomer and NoCustomerWhenOpen of a transaction.</summary>
        Public Shared Function GetNameAndNumberOfCustomer(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As DataTable
            Dim args As New SqlArgs
            Return SqlRun.Query(objCnn, Nothing, "Select TransactionName, NoCustomer, NoCustomerWhenOpen From OrderTransactionFront Where TransactionID = " & args.Add(transID) & _
                                " AND ComputerID = " & args.Add(transComID), args)
        End Function

        ''' <summary>Returns the name of a table, or "".</summary>
        Public Shared Function GetTableName(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal tableID As Integer) As String
            Dim args As New SqlArgs
            Dim value As Object = SqlRun.Scalar(objCnn, Nothing, "Select TableName From TableNo Where TableID = " & args.Add(tableID), args)
            If value Is Nothing Then Return ""
            Return CStr(value)
        End Function

        ''' <summary>Returns SeatID and SeatName of a seat, or of every seat when seatID is 0.</summary>
        Public Shared Function GetSeatName(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal seatID As Integer) As DataTable
            Dim args As New SqlArgs
            Dim sql As String = "Select SeatID, SeatName From SeatNo"
            If seatID <> 0 Then sql &= " Where SeatID = " & args.Add(seatID)
            Return SqlRun.Query(objCnn, Nothing, sql & " Order By SeatOrdering, SeatID", args)
        End Function

        ''' <summary>Returns GroupNo, GroupNoName and GroupNoShortName of a group, or of every group when groupNo is 0.</summary>
        Public Shared Function GetOrderGroupNoMapping(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal groupNo As Integer) As DataTable
            Dim args As New SqlArgs
            Dim sql As String = "Select * From OrderGroupNoMapping"
            If groupNo <> 0 Then sql &= " Where GroupNo = " & args.Add(groupNo)
            Return SqlRun.Query(objCnn, Nothing, sql & " Order By GroupNo", args)
        End Function

        ''' <summary>
        ''' Returns the bill detail reference number of a transaction. A transaction without one gets the next
        ''' number of its shop and sale date, which is saved in the transaction when isSave is True.
        ''' </summary>
        Public Shared Function GetBillDetailReferenceNo(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal isSave As Boolean) As Integer
            Dim args As New SqlArgs
            Dim dt As DataTable = SqlRun.Query(objCnn, Nothing, "Select ShopID, SaleDate, BillDetailReferenceNo From OrderTransactionFront Where TransactionID = " & args.Add(transID) & _
                                               " AND ComputerID = " & args.Add(transComID), args)
            If dt.Rows.Count = 0 Then Return 0
            If CInt(dt.Rows(0)("BillDetailReferenceNo")) <> 0 Then Return CInt(dt.Rows(0)("BillDetailReferenceNo"))
            args = New SqlArgs
            Dim shop As String = args.Add(dt.Rows(0)("ShopID"))
            Dim saleDate As String = args.Add(dt.Rows(0)("SaleDate"))
            Dim value As Object = SqlRun.Scalar(objCnn, Nothing, "Select Max(RefNo) From (Select BillDetailReferenceNo as RefNo From OrderTransactionFront Where ShopID = " & shop & _
                                                " AND SaleDate = " & saleDate & " UNION ALL Select BillDetailReferenceNo From OrderTransaction Where ShopID = " & shop & _
                                                " AND SaleDate = " & saleDate & ") r", args)
            Dim newNo As Integer = 1
            If value IsNot Nothing Then newNo = CInt(value) + 1
            If isSave Then
                args = New SqlArgs
                SqlRun.Execute(objCnn, Nothing, "Update OrderTransactionFront Set BillDetailReferenceNo = " & args.Add(newNo) & " Where TransactionID = " & args.Add(transID) & _
                               " AND ComputerID = " & args.Add(transComID), args)
            End If
            Return newNo
        End Function

        ''' <summary>Saves the end time (SQL date-time text) of a transaction.</summary>
        Public Shared Sub SetEndTimeInTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal endTime As String)
            Dim args As New SqlArgs
            SqlRun.Execute(objCnn, Nothing, "Update OrderTransactionFront Set EndTime = " & args.Add(SqlRun.DateValue(endTime)) & " Where TransactionID = " & args.Add(transID) & _
                           " AND ComputerID = " & args.Add(transComID), args)
        End Sub

        ''' <summary>
        ''' Returns the buffet products ordered in a transaction whose product type is in the comma-separated
        ''' list: ProductBuffetID, TotalAmount, ExtentProductID, ExtentTimeEvery and ExtentTimeRoundUp.
        ''' </summary>
        Public Shared Function GetBuffetProductInOrder(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal productTypeID As String) As DataTable
            Dim args As New SqlArgs
            Return SqlRun.Query(objCnn, Nothing, "Select b.ProductBuffetID, Sum(od.Amount) as TotalAmount, b.ExtentProductID, b.ExtentTimeEvery, b.ExtentTimeRoundUp " & _
                                "From OrderDetailFront od, Products p, ProductBuffetSetting b Where od.ProductID = p.ProductID AND od.ProductID = b.ProductBuffetID " & _
                                " AND od.TransactionID = " & args.Add(transID) & " AND od.ComputerID = " & args.Add(transComID) & " AND od.OrderStatusID NOT IN (3, 4) AND od.Deleted = 0 " & _
                                " AND p.ProductTypeID IN " & args.AddList(productTypeID) & _
                                " Group By b.ProductBuffetID, b.ExtentProductID, b.ExtentTimeEvery, b.ExtentTimeRoundUp Order By b.ProductBuffetID", args)
        End Function

        ''' <summary>True when the product sells e-vouchers (it has an e-voucher setting).</summary>
        Public Shared Function IsEVoucherProduct(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal productID As Integer) As Boolean
            Dim args As New SqlArgs
            Return SqlRun.Query(objCnn, Nothing, "Select ProductID From ProductEVoucherSetting Where ProductID = " & args.Add(productID), args).Rows.Count > 0
        End Function

        ''' <summary>Returns the other income rows of a transaction with their type code and names.</summary>
        Public Shared Function ListOtherIncomeDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal isFrontTable As Boolean) As DataTable
            Dim args As New SqlArgs
            Dim table As String = "OrderTransactionOtherIncomeDetail"
            If isFrontTable Then table &= "Front"
            Return SqlRun.Query(objCnn, Nothing, "Select oi.*, t.IncomeCode, t.IncomeName, t.DisplayName, t.IsDefaultIncome From " & table & " oi LEFT OUTER JOIN OtherIncomeType t " & _
                                " ON oi.IncomeTypeID = t.IncomeTypeID Where oi.TransactionID = " & args.Add(transID) & " AND oi.ComputerID = " & args.Add(transComID) & " Order By oi.IncomeDetailID", args)
        End Function

        ''' <summary>Records that an order line was moved from one transaction to another (amount and price as moved).</summary>
        Public Shared Sub InsertChangeTransactionOrderLink(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal toTransID As Integer, ByVal toComID As Integer, ByVal toOrderID As Integer, _
                                                           ByVal fromTransID As Integer, ByVal fromComID As Integer, ByVal fromOrderID As Integer, ByVal productID As Integer, _
                                                           ByVal otherProductName As String, ByVal amount As Decimal, ByVal totalPrice As Decimal)
            Dim args As New SqlArgs
            SqlRun.Execute(objCnn, Nothing, "Insert INTO ChangeTransactionOrderLink(ToTransactionID, ToComputerID, ToOrderDetailID, FromTransactionID, FromComputerID, FromOrderDetailID, " & _
                           "ProductID, OtherFoodName, Amount, TotalPrice, InsertDateTime) Values(" & args.Add(toTransID) & ", " & args.Add(toComID) & ", " & args.Add(toOrderID) & ", " & _
                           args.Add(fromTransID) & ", " & args.Add(fromComID) & ", " & args.Add(fromOrderID) & ", " & args.Add(productID) & ", " & args.Add(otherProductName) & ", " & _
                           args.Add(amount) & ", " & args.Add(totalPrice) & ", Now())", args)
        End Sub

        ''' <summary>Returns the products (ProductID, ProductName) already ordered in the transaction that may not be ordered together with productID.</summary>
        Public Shared Function NotOrderTogether_ListProductCanNotOrderTogetherWithThisProductFromOrderDetailFront(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, _
                                                           ByVal transID As Integer, ByVal transComID As Integer, ByVal productID As Integer) As DataTable
            Dim args As New SqlArgs
            Dim pid As String = args.Add(productID)
            Return SqlRun.Query(objCnn, Nothing, "Select Distinct p.ProductID, p.ProductName From OrderDetailFront od, Products p, ProductNotOrderTogether n Where od.ProductID = p.ProductID " & _
                                " AND od.TransactionID = " & args.Add(transID) & " AND od.ComputerID = " & args.Add(transComID) & " AND od.OrderStatusID NOT IN (3, 4) AND od.Amount > 0 " & _
                                " AND ((n.ProductID = " & pid & " AND n.NotOrderTogetherProductID = od.ProductID) OR (n.NotOrderTogetherProductID = " & pid & " AND n.ProductID = od.ProductID))", args)
        End Function

        ''' <summary>Returns the products of the comma-separated list (ProductID, ProductName) that may not be ordered together with productID.</summary>
        Public Shared Function NotOrderTogether_GetProductCanNotOrderTogetherWithGroupOfProduct(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal productID As Integer, _
                                                                                                ByVal groupOfProductID As String) As DataTable
            Dim args As New SqlArgs
            Dim pid As String = args.Add(productID)
            Dim ids As String = args.AddList(groupOfProductID)
            Return SqlRun.Query(objCnn, Nothing, "Select Distinct p.ProductID, p.ProductName From Products p, ProductNotOrderTogether n Where p.ProductID IN " & ids & _
                                " AND ((n.ProductID = " & pid & " AND n.NotOrderTogetherProductID = p.ProductID) OR (n.NotOrderTogetherProductID = " & pid & " AND n.ProductID = p.ProductID))", args)
        End Function

        ''' <summary>
        ''' Returns the products already in the target transaction (ProductID, OtherFoodName, ProductSetType,
        ''' TotalAmount) with an AlreadyProcess column of 0 for the caller to mark.
        ''' </summary>
        Public Shared Function GetOrderProductForCopyOrderTo(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer) As DataTable
            Dim args As New SqlArgs
            Return SqlRun.Query(objCnn, Nothing, "Select ProductID, OtherFoodName, ProductSetType, Sum(Amount) as TotalAmount, 0 as AlreadyProcess From OrderDetailFront " & _
                                "Where TransactionID = " & args.Add(transID) & " AND ComputerID = " & args.Add(transComID) & " AND OrderStatusID NOT IN (3, 4) AND Deleted = 0 " & _
                                "Group By ProductID, OtherFoodName, ProductSetType", args)
        End Function

        ''' <summary>
        ''' Returns the products of a transaction that can be returned (ProductID, ProductName, ProductSetType,
        ''' TotalAmount, OrderIDHasComment: the order ID of a line with comments, else 0), and in
        ''' oldReturnOrderDetail the returned lines already saved (OrderDetailID, ProductID, ProductName,
        ''' ReturnAmount, CurrentAmount, ReturnFromOrderDetailID).
        ''' </summary>
        Public Shared Function GetOrderForReturn(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal posComID As Integer, _
                                                 ByVal isFrontTable As Boolean, ByVal langIDForProductName As Integer, ByRef oldReturnOrderDetail As DataTable) As DataTable
            Dim od As String = OrderTable(isFrontTable)
            Dim pName As String = "If(od.ProductID = 0, od.OtherFoodName, " & ProductNameColumn(langIDForProductName) & ")"
            Dim args As New SqlArgs
            Dim t As String = args.Add(transID)
            Dim c As String = args.Add(transComID)
            Dim hasComment As String = "If(Exists(Select 1 From OrderCommentLinkFront oc Where oc.TransactionID = od.TransactionID AND oc.ComputerID = od.ComputerID " & _
                                       " AND oc.CommentForOrderID = od.OrderDetailID), od.OrderDetailID, 0)"
            ' TotalAmount is what is left: the ordered lines with the returned lines (SubRoomID 1) of the same line taken off.
            Dim result As DataTable = SqlRun.Query(objCnn, Nothing, "Select od.ProductID, Max(" & pName & ") as ProductName, od.ProductSetType, Sum(od.Amount) as TotalAmount, " & _
                                                   "If(od.SubRoomID = 1, IfNull(rl.ReturnFromOrderDetailID, 0), " & hasComment & ") as OrderIDHasComment From " & od & " od LEFT OUTER JOIN Products p ON od.ProductID = p.ProductID " & _
                                                   "LEFT OUTER JOIN OrderReturnProductLinkTemp rl ON rl.TransactionID = od.TransactionID AND rl.ComputerID = od.ComputerID AND rl.OrderDetailID = od.OrderDetailID " & _
                                                   "Where od.TransactionID = " & t & " AND od.ComputerID = " & c & " AND od.ProductSetType IN (0, 1) " & _
                                                   " AND od.OrderStatusID NOT IN (3, 4, 5) AND od.Deleted = 0 AND ((od.Amount > 0 AND od.SubRoomID = 0) OR (od.Amount < 0 AND od.SubRoomID = 1)) " & _
                                                   "Group By od.ProductID, od.OtherFoodName, od.ProductSetType, OrderIDHasComment Having Max(od.Amount) > 0 Order By Min(od.OrderDetailID)", args)
            oldReturnOrderDetail = SqlRun.Query(objCnn, Nothing, "Select od.OrderDetailID, od.ProductID, " & pName & " as ProductName, od.Amount as ReturnAmount, 0.0 as CurrentAmount, " & _
                                                "IfNull(rl.ReturnFromOrderDetailID, 0) as ReturnFromOrderDetailID From " & od & " od LEFT OUTER JOIN Products p ON od.ProductID = p.ProductID " & _
                                                "LEFT OUTER JOIN OrderReturnProductLinkTemp rl ON rl.TransactionID = od.TransactionID AND rl.ComputerID = od.ComputerID AND rl.OrderDetailID = od.OrderDetailID " & _
                                                "Where od.TransactionID = " & t & " AND od.ComputerID = " & c & " AND od.SubRoomID = 1 AND od.Amount < 0 AND od.OrderStatusID NOT IN (3, 4) " & _
                                                "Order By od.OrderDetailID", args)
            For Each oldRow As DataRow In oldReturnOrderDetail.Rows
                For Each row As DataRow In result.Rows
                    If row("ProductID") = oldRow("ProductID") AndAlso row("OrderIDHasComment") = oldRow("ReturnFromOrderDetailID") AndAlso row("ProductName") = oldRow("ProductName") Then
                        oldRow("CurrentAmount") = row("TotalAmount")
                    End If
                Next
            Next
            Return result
        End Function

        ''' <summary>
        ''' Returns the order lines of a transaction (all lines, or those in the comma-separated orderID) with
        ''' the product names, promotion amount type, comment and set links that the order list is built from.
        ''' </summary>
        Public Shared Function GetCurrentOrderDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal orderID As String, _
                                                     ByVal posComID As Integer, ByVal isDisplayOrderAtEndOfList As Boolean, ByVal langIDForProductName As Integer, _
                                                     ByVal langIDForProductScreenName As Integer, ByVal dtProductField As DataTable) As DataTable
            Return ListOrderDetail(objCnn, True, transID, transComID, orderID, isDisplayOrderAtEndOfList, langIDForProductName, langIDForProductScreenName)
        End Function

        ''' <summary>Same as GetCurrentOrderDetail, read from the tables of completed transactions.</summary>
        Public Shared Function GetCurrentOrderDetailFromCompleteTransaction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal orderID As String, _
                                                     ByVal posComID As Integer, ByVal isDisplayOrderAtEndOfList As Boolean, ByVal langIDForProductName As Integer, _
                                                     ByVal langIDForProductScreenName As Integer, ByVal dtProductField As DataTable) As DataTable
            Return ListOrderDetail(objCnn, False, transID, transComID, orderID, isDisplayOrderAtEndOfList, langIDForProductName, langIDForProductScreenName)
        End Function

        Private Shared Function ListOrderDetail(ByVal objCnn As MySqlConnection, ByVal isFrontTable As Boolean, ByVal transID As Integer, ByVal transComID As Integer, ByVal orderID As String, _
                                                ByVal isDisplayOrderAtEndOfList As Boolean, ByVal langIDForProductName As Integer, ByVal langIDForProductScreenName As Integer) As DataTable
            Dim od As String = OrderTable(isFrontTable)
            Dim suffix As String = ""
            If isFrontTable Then suffix = "Front"
            Dim args As New SqlArgs
            Dim sql As String = "Select od.TransactionID, od.ComputerID, od.OrderDetailID as OrderID, 0 as SplitNo, od.ProductID, IfNull(p.ProductCode, '') as ProductCode, " & _
                " If(od.ProductID = 0, od.OtherFoodName, " & ProductNameColumn(langIDForProductName) & ") as ProductName, " & _
                " If(od.ProductID = 0, od.OtherFoodName, " & ProductNameColumn(langIDForProductScreenName) & ") as ProductScreenName, " & _
                " If(od.ProductID = 0, od.OtherFoodName, " & ProductNameColumn(1) & ") as ProductName1, " & _
                " If(od.ProductID = 0, od.OtherFoodName, " & ProductNameColumn(2) & ") as ProductName2, " & _
                " If(od.ProductID = 0, od.OtherFoodName, " & ProductNameColumn(3) & ") as ProductName3, " & _
                " od.Amount, od.Price, od.RetailPrice, (od.Amount * od.Price) as TotalPrice, od.Comment, od.OrderStatusID, od.VATType, IfNull(ppg.AmountType, 0) as AmountType, " & _
                " od.ProductSetType, od.HasServiceCharge, od.NoPrintBill, od.DiscountAllow, od.PromotionPriceID, od.PromotionNPriceID, od.PrintStatus, " & _
                " If(od.ProductSetType IN (1, 6, 7), 1, 0) as IsParent, If(cl.CommentForOrderID IS NULL, 0, 1) as IsComment, " & _
                " If(cl.CommentForOrderID IS NOT NULL AND cl.ProductSetType = 15, 1, 0) as IsCommentRequireAmount, " & _
                " IfNull(cl.CommentForOrderID, IfNull((Select Min(sl.OrderLinkID) From OrderProductSetLinkDetail" & suffix & " sl Where sl.TransactionID = od.TransactionID " & _
                "   AND sl.ComputerID = od.ComputerID AND sl.OrderDetailID = od.OrderDetailID AND sl.OrderLinkID <> od.OrderDetailID), 0)) as OrderLinkID, " & _
                " od.SaleMode, od.StaffID, od.StaffID as SeatID, od.OrderGroupID, od.SubmitOrderDateTime, od.SubRoomID, od.ProductTotalPriceRoundingType, s.PositionPrefix, s.PrefixText " & _
                "From " & od & " od LEFT OUTER JOIN Products p ON od.ProductID = p.ProductID " & _
                " LEFT OUTER JOIN PromotionPriceGroup ppg ON ppg.PriceGroupID = If(od.PromotionNPriceID <> 0, od.PromotionNPriceID, od.PromotionPriceID) " & _
                " LEFT OUTER JOIN SaleMode s ON s.SaleModeID = od.SaleMode " & _
                " LEFT OUTER JOIN (Select TransactionID, ComputerID, OrderDetailID, Min(CommentForOrderID) as CommentForOrderID, Max(ProductSetType) as ProductSetType " & _
                "   From OrderCommentLink" & suffix & " Group By TransactionID, ComputerID, OrderDetailID) cl " & _
                "   ON cl.TransactionID = od.TransactionID AND cl.ComputerID = od.ComputerID AND cl.OrderDetailID = od.OrderDetailID " & _
                "Where od.TransactionID = " & args.Add(transID) & " AND od.ComputerID = " & args.Add(transComID) & " AND od.Deleted = 0 "
            If orderID <> "" Then sql &= " AND od.OrderDetailID IN " & args.AddList(orderID)
            If isDisplayOrderAtEndOfList Then
                sql &= " Order By od.OrderDetailID"
            Else
                sql &= " Order By od.OrderDetailID DESC"
            End If
            Dim dt As DataTable = SqlRun.Query(objCnn, Nothing, sql, args)
            For Each col As String In New String() {"ProductName", "ProductScreenName", "ProductName1", "ProductName2", "ProductName3"}
                pRoMiSeUtil.pRoMiSeUtil.SetProductNameBySaleMode(dt, col, "PrefixText")
            Next
            Return dt
        End Function
    End Class
#End Region

#Region "POSManageTransactionHistory"
    ''' <summary>
    ''' History of changed, deleted, voided and moved order lines, and the reasons and staff given for them.
    ''' </summary>
    Public Class POSManageTransactionHistory
        ''' <summary>Status written with a deleted or voided order line (HistoryStatus).</summary>
        Public Enum EnumDetailHistoryStatus
            DeleteOrder = 1
            DeleteOrderAfterPrintKitchen = 2
            VoidOrderDetail = 3
            Start3_DeleteOrder = 4
            Start3_VoidOrderDetail = 5
        End Enum

        ''' <summary>Records a change of amount of one order line (old and new amount, staff, computer and times).</summary>
        Public Shared Sub InsertChangeOrderHistory(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal dtHistoryField As DataTable, _
                                                   ByVal transID As Integer, ByVal transComID As Integer, ByVal productID As Integer, ByVal productName As String, _
                                                   ByVal pricePerUnit As Decimal, ByVal fromAmount As Decimal, ByVal toAmount As Decimal, ByVal staffID As Integer, _
                                                   ByVal actionComID As Integer, ByVal tableID As Integer, ByVal orderDateTime As Date, ByVal actionDateTime As Object, _
                                                   ByVal historyStatus As Integer, ByVal reasonText As String)
            Dim args As New SqlArgs
            SqlRun.Execute(objCnn, objTrans, "Insert INTO HistoryOfChangeDetail(TransactionID, ComputerID, OrderDetailID, ProductID, ProductName, PricePerUnit, FromAmount, ToAmount, " & _
                           "StaffID, ActionComputerID, TableID, OrderDateTime, ActionDateTime, HistoryStatus, ReasonText) Values(" & args.Add(transID) & ", " & args.Add(transComID) & _
                           ", 0, " & args.Add(productID) & ", " & args.Add(productName) & ", " & args.Add(pricePerUnit) & ", " & args.Add(fromAmount) & ", " & args.Add(toAmount) & _
                           ", " & args.Add(staffID) & ", " & args.Add(actionComID) & ", " & args.Add(tableID) & ", " & args.Add(HistoryDate(orderDateTime)) & ", " & _
                           args.Add(HistoryDate(actionDateTime)) & ", " & args.Add(historyStatus) & ", " & args.Add(reasonText) & ")", args)
        End Sub

        Private Shared Function HistoryDate(ByVal value As Object) As Object
            If TypeOf value Is Date AndAlso CDate(value) = Date.MinValue Then Return DBNull.Value
            Return SqlRun.DateValue(value)
        End Function

        ''' <summary>Records each of the deleted or voided order lines (their product, price and amount) before they are removed.</summary>
        Public Shared Sub InsertDeleteOrderHistory(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal dtHistoryField As DataTable, _
                                                   ByVal transID As Integer, ByVal transComID As Integer, ByVal orderID() As Integer, ByVal staffID As Integer, _
                                                   ByVal actionComID As Integer, ByVal tableID As Integer, ByVal actionDateTime As Date, ByVal historyStatus As Integer, ByVal reasonText As String)
            If orderID Is Nothing OrElse orderID.Length = 0 Then Exit Sub
            Dim args As New SqlArgs
            SqlRun.Execute(objCnn, objTrans, "Insert INTO HistoryOfChangeDetail(TransactionID, ComputerID, OrderDetailID, ProductID, ProductName, PricePerUnit, FromAmount, ToAmount, " & _
                           "StaffID, ActionComputerID, TableID, OrderDateTime, ActionDateTime, HistoryStatus, ReasonText) " & _
                           "Select od.TransactionID, od.ComputerID, od.OrderDetailID, od.ProductID, If(od.ProductID = 0, od.OtherFoodName, IfNull(p.ProductName, '')), od.Price, od.Amount, 0, " & _
                           args.Add(staffID) & ", " & args.Add(actionComID) & ", " & args.Add(tableID) & ", od.SubmitOrderDateTime, " & args.Add(actionDateTime) & ", " & _
                           args.Add(historyStatus) & ", " & args.Add(reasonText) & " From OrderDetailFront od LEFT OUTER JOIN Products p ON od.ProductID = p.ProductID " & _
                           "Where od.TransactionID = " & args.Add(transID) & " AND od.ComputerID = " & args.Add(transComID) & " AND od.OrderDetailID IN " & args.AddList(orderID), args)
        End Sub

        ''' <summary>Records the reasons (reason IDs) given by a staff for deleting or voiding order lines.</summary>
        Public Shared Sub InsertReasonOrderDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal transID As Integer, ByVal transComID As Integer, _
                                                  ByVal staffID As Integer, ByVal reasonID() As Integer, ByVal reasonStatus As Integer, ByVal reasonDateTime As Date)
            If reasonID Is Nothing Then Exit Sub
            For Each id As Integer In reasonID
                Dim args As New SqlArgs
                SqlRun.Execute(objCnn, objTrans, "Insert INTO OrderReasonDetail(TransactionID, ComputerID, ReasonID, StaffID, ReasonStatus, ReasonDateTime) Values(" & args.Add(transID) & ", " & _
                               args.Add(transComID) & ", " & args.Add(id) & ", " & args.Add(staffID) & ", " & args.Add(reasonStatus) & ", " & args.Add(reasonDateTime) & ")", args)
            Next
        End Sub

        ''' <summary>Records that a member was keyed in by hand, by which staff, why and when.</summary>
        Public Shared Sub InsertManualKeyInputMemberHistory(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, _
                                                            ByVal memberID As Integer, ByVal staffID As Integer, ByVal actionComID As Integer, ByVal actionDateTime As Date, _
                                                            ByVal shopID As Integer, ByVal actionType As Integer, ByVal reasonText As String)
            Dim args As New SqlArgs
            SqlRun.Execute(objCnn, Nothing, "Insert INTO ManualKeyInputMemberHistory(TransactionID, ComputerID, MemberID, StaffID, ActionComputerID, ActionDateTime, ShopID, ActionType, ReasonText) " & _
                           "Values(" & args.Add(transID) & ", " & args.Add(transComID) & ", " & args.Add(memberID) & ", " & args.Add(staffID) & ", " & args.Add(actionComID) & ", " & _
                           args.Add(actionDateTime) & ", " & args.Add(shopID) & ", " & args.Add(actionType) & ", " & args.Add(reasonText) & ")", args)
        End Sub

        Private Shared Sub InsertMoveHistory(ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal fromTransID As Integer, ByVal fromComID As Integer, _
                                             ByVal fromOrderID As Integer, ByVal fromTableID As Integer, ByVal productID As Integer, ByVal productName As String, _
                                             ByVal fromAmount As Decimal, ByVal pricePerUnit As Decimal, ByVal toTransID As Integer, ByVal toComID As Integer, _
                                             ByVal toOrderID As Integer, ByVal toTableID As Integer, ByVal totalProductAmount As Decimal, ByVal toAmount As Decimal, _
                                             ByVal staffID As Integer, ByVal actionComID As Integer, ByVal submitOrderDateTime As Object, ByVal moveDateTime As Date, _
                                             ByVal transactionMode As Integer, ByVal reasonText As String)
            Dim args As New SqlArgs
            SqlRun.Execute(objCnn, objTrans, "Insert INTO HistoryOfMoveOrderDetail(FromTransactionID, FromComputerID, FromOrderDetailID, FromTableID, ProductID, ProductName, FromAmount, " & _
                           "PricePerUnit, ToTransactionID, ToComputerID, ToOrderDetailID, ToTableID, TotalProductAmount, ToAmount, StaffID, ActionComputerID, SubmitOrderDateTime, " & _
                           "MoveDateTime, TransactionMode, ReasonText) Values(" & args.Add(fromTransID) & ", " & args.Add(fromComID) & ", " & args.Add(fromOrderID) & ", " & _
                           args.Add(fromTableID) & ", " & args.Add(productID) & ", " & args.Add(productName) & ", " & args.Add(fromAmount) & ", " & args.Add(pricePerUnit) & ", " & _
                           args.Add(toTransID) & ", " & args.Add(toComID) & ", " & args.Add(toOrderID) & ", " & args.Add(toTableID) & ", " & args.Add(totalProductAmount) & ", " & _
                           args.Add(toAmount) & ", " & args.Add(staffID) & ", " & args.Add(actionComID) & ", " & args.Add(HistoryDate(submitOrderDateTime)) & ", " & _
                           args.Add(moveDateTime) & ", " & args.Add(transactionMode) & ", " & args.Add(reasonText) & ")", args)
        End Sub

        ''' <summary>Records an order line moved or copied to another transaction (from and to order, amounts, staff, times, mode and reason).</summary>
        Public Shared Sub InsertMoveOrderHistory(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal dtHistoryField As DataTable, _
                                                 ByVal fromTransID As Integer, ByVal fromComID As Integer, ByVal fromOrderID As Integer, ByVal fromTableID As Integer, _
                                                 ByVal productID As Integer, ByVal otherProductName As String, ByVal fromAmount As Decimal, ByVal pricePerUnit As Decimal, _
                                                 ByVal toTransID As Integer, ByVal toComID As Integer, ByVal toOrderID As Integer, ByVal toTableID As Integer, _
                                                 ByVal totalProductAmount As Decimal, ByVal toAmount As Decimal, ByVal staffID As Integer, ByVal actionComID As Integer, _
                                                 ByVal submitOrderDateTime As Date, ByVal moveDateTime As Date, ByVal transactionMode As Integer, ByVal reasonText As String)
            InsertMoveHistory(objCnn, Nothing, fromTransID, fromComID, fromOrderID, fromTableID, productID, otherProductName, fromAmount, pricePerUnit, toTransID, toComID, _
                              toOrderID, toTableID, totalProductAmount, toAmount, staffID, actionComID, submitOrderDateTime, moveDateTime, transactionMode, reasonText)
        End Sub

        ''' <summary>Records an order line moved inside the caller's transaction (as when an order is let ahead in the kitchen display).</summary>
        Public Shared Sub InsertMoveOrderHistory(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, _
                                                 ByVal fromTransID As Integer, ByVal fromComID As Integer, ByVal fromOrderID As Integer, ByVal fromTableID As Integer, _
                                                 ByVal productID As Integer, ByVal productName As String, ByVal fromAmount As Decimal, ByVal pricePerUnit As Decimal, _
                                                 ByVal toTransID As Integer, ByVal toComID As Integer, ByVal toOrderID As Integer, ByVal toTableID As Integer, _
                                                 ByVal toAmount As Decimal, ByVal staffID As Integer, ByVal actionComID As Integer, ByVal moveDateTime As Date, _
                                                 ByVal transactionMode As Integer, ByVal reasonText As String)
            InsertMoveHistory(objCnn, objTrans, fromTransID, fromComID, fromOrderID, fromTableID, productID, productName, fromAmount, pricePerUnit, toTransID, toComID, _
                              toOrderID, toTableID, toAmount, toAmount, staffID, actionComID, DBNull.Value, moveDateTime, transactionMode, reasonText)
        End Sub
    End Class
#End Region

#Region "POSOrderMySQL"
    ''' <summary>
    ''' Order line SQL of the front-end library.
    ''' </summary>
    Public Class POSOrderMySQL
        ''' <summary>Returns the amount of buffet products ordered in a transaction whose product type is in the comma-separated list.</summary>
        Public Shared Function GetAllBuffetProductAmountInOrder(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal transID As Integer, ByVal transComID As Integer, ByVal productTypeID As String) As Integer
            Dim args As New SqlArgs
            Dim value As Object = SqlRun.Scalar(objCnn, Nothing, "Select Sum(od.Amount) From OrderDetailFront od, Products p, ProductBuffetSetting b Where od.ProductID = p.ProductID " & _
                                                " AND od.ProductID = b.ProductBuffetID AND od.TransactionID = " & args.Add(transID) & " AND od.ComputerID = " & args.Add(transComID) & _
                                                " AND od.OrderStatusID NOT IN (3, 4) AND od.Deleted = 0 AND p.ProductTypeID IN " & args.AddList(productTypeID), args)
            If value Is Nothing Then Return 0
            Return CInt(value)
        End Function

        ''' <summary>Deletes order lines (comma-separated IDs) with their discount, process, link and comment rows.</summary>
        Public Shared Sub DeleteOrderDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal strOrderID As String, _
                                            ByVal transID As Integer, ByVal transComID As Integer)
            For Each table As String In New String() {"OrderDetailFront", "OrderBookRecordFront", "OrderStaffDetailFront", "OrderUnSelectComponent", "OrderDiscountDetailFront", _
                                                       "OrderDetailPriceOtherDiscountTemp", "OrderProcessDetailFront", "OrderPromotionDiscountDetailFront", "OrderProductSetLinkDetailFront"}
                Dim args As New SqlArgs
                SqlRun.Execute(objCnn, objTrans, "Delete From " & table & " Where TransactionID = " & args.Add(transID) & " AND ComputerID = " & args.Add(transComID) & _
                               " AND OrderDetailID IN " & args.AddList(strOrderID), args)
            Next
            Dim calcTempArgs As New SqlArgs
            SqlRun.Execute(objCnn, objTrans, "Delete From OrderDetailPriceCalculateTemp Where TransactionID = " & calcTempArgs.Add(transID) & " AND ComputerID = " & calcTempArgs.Add(transComID) & _
                           " AND OrderID IN " & calcTempArgs.AddList(strOrderID), calcTempArgs)
            ' Comment lines of the deleted lines go with them.
            Dim commentArgs As New SqlArgs
            Dim t As String = commentArgs.Add(transID)
            Dim c As String = commentArgs.Add(transComID)
            Dim ids As String = commentArgs.AddList(strOrderID)
            Dim comments As DataTable = SqlRun.Query(objCnn, objTrans, "Select OrderDetailID From OrderCommentLinkFront Where TransactionID = " & t & " AND ComputerID = " & c & _
                                                     " AND CommentForOrderID IN " & ids, commentArgs)
            If comments.Rows.Count > 0 Then
                Dim commentIDs As New List(Of String)
                For Each r As DataRow In comments.Rows
                    commentIDs.Add(CStr(r("OrderDetailID")))
                Next
                Dim commentLineArgs As New SqlArgs
                SqlRun.Execute(objCnn, objTrans, "Delete From OrderDetailFront Where TransactionID = " & commentLineArgs.Add(transID) & " AND ComputerID = " & commentLineArgs.Add(transComID) & _
                               " AND OrderDetailID IN " & commentLineArgs.AddList(String.Join(", ", commentIDs)), commentLineArgs)
            End If
            SqlRun.Execute(objCnn, objTrans, "Delete From OrderCommentLinkFront Where TransactionID = " & t & " AND ComputerID = " & c & " AND (CommentForOrderID IN " & ids & _
                           " OR OrderDetailID IN " & ids & ")", commentArgs)
        End Sub

        ''' <summary>
        ''' Marks the kitchen process rows of order lines (comma-separated IDs) with a process status, the staff and
        ''' the time (SQL text) instead of deleting them.
        ''' </summary>
        Public Shared Sub DeleteGroupOfOrderProcessDetail(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal objTrans As MySqlTransaction, ByVal productLevelID As Integer, _
                                                          ByVal strOrderID As String, ByVal transID As Integer, ByVal transComID As Integer, ByVal processStatus As Integer, _
                                                          ByVal updateStaffID As Integer, ByVal updateDateTime As String)
            Dim args As New SqlArgs
            SqlRun.Execute(objCnn, objTrans, "Update OrderProcessDetailFront op, OrderDetailFront od Set op.ProcessStatus = " & args.Add(processStatus) & ", op.FinishStaffID = " & _
                           args.Add(updateStaffID) & ", op.FinishDateTime = " & args.Add(SqlRun.DateValue(updateDateTime)) & " Where op.ProductLevelID = " & args.Add(productLevelID) & _
                           " AND op.ProcessID = od.ProcessID AND od.ProcessID <> 0 AND od.TransactionID = " & args.Add(transID) & " AND od.ComputerID = " & args.Add(transComID) & _
                           " AND od.OrderDetailID IN " & args.AddList(strOrderID), args)
        End Sub
    End Class
#End Region

#Region "POSDiscountMySQL"
    ''' <summary>
    ''' Discount type numbers of the front-end discount library (the TypeID values of the discount rows).
    ''' </summary>
    Public Class POSDiscountMySQL
        ''' <summary>Where a coupon discount comes from (VoucherDetail.TypeID of an automatic coupon).</summary>
        Public Enum CalculateDiscountFrom
            CouponPricePromotion = 2
        End Enum

        ''' <summary>TypeID of a discount row that is given to an order line by a coupon.</summary>
        Public Enum EnumDiscountObject
            OrderDetail = 4
        End Enum

        ''' <summary>TypeID of discount rows (OrderPromotionDiscountDetailFront.TypeID).</summary>
        Public Enum EnumDiscountType
            DiscountNPromotion = 2
        End Enum

        ''' <summary>Loyalty card references of the fuel-station feature.</summary>
        Public Class POSPTTFeature
            ''' <summary>Where a loyalty reference number was read from.</summary>
            Public Enum ReferenceFromTELROMEXType
                TELROMEXStation = 1
                TELROMEXWallet = 2
            End Enum
        End Class
    End Class
#End Region

End Namespace
