' Small working replacement for the class FrontObjLib of the maker's FrontCenterObjectLib library, which is
' not to be had (the dialogs of that namespace are in FrontCenterObjectLib.vb): member look-ups in the local
' database (Members), the daily use limit of member promotions, and the head-office calls. The head office is
' an outside service that cannot be reached here: its address comes from the shop setting
' ShopProperty.IPServerHQ (this machine in src/sql/settings.sql), and a member fetched from it is never found.
Imports MySql.Data.MySqlClient
Imports POSMySQL
Imports POSMySQL.POSControl
Imports POSTypeClass

Namespace FrontCenterObjectLib

    ''' <summary>
    ''' Member and head-office functions shared by the front screens.
    ''' </summary>
    Public Class FrontObjLib
        ''' <summary>Program property that holds how many times a member may use promotions in one day (0: no limit).</summary>
        Private Const PROPERTY_MEMBER_USE_PER_DAY As Integer = 153

        ''' <summary>Returns the head-office address of the shop (setting ShopProperty.IPServerHQ), or "".</summary>
        Public Shared Function GetIPServerHQ(ByVal objCnn As MySqlConnection, ByVal dbUtil As CDBUtil) As String
            Dim args As New SqlArgs
            Dim value As Object = SqlRun.Scalar(objCnn, Nothing, "Select IPServerHQ From ShopProperty Where ShopID = " & args.Add(FrontUtil.clsUtilData.POSShopID), args)
            If value Is Nothing Then Return ""
            Return CStr(value)
        End Function

        ''' <summary>
        ''' Fetches a member from the head office and stores it locally. The head office cannot be reached here,
        ''' so the member is not found: returns False and leaves memberInfo as it was.
        ''' </summary>
        Public Shared Function GetMemberFromHqSetMemberLocal(ByVal objCnn As MySqlConnection, ByVal dbUtil As CDBUtil, ByVal shopID As Integer, _
                                                             ByVal memberCode As String, ByRef memberInfo As clsMemberInfo) As Boolean
            Return False
        End Function

        ''' <summary>Finds an active member by code in the local database and fills memberInfo; False when there is none.</summary>
        Public Shared Function GetMemberInfoFromMemberCode(ByVal objCnn As MySqlConnection, ByVal dbUtil As CDBUtil, ByVal memberCode As String, ByRef memberInfo As clsMemberInfo) As Boolean
            Dim args As New SqlArgs
            Dim dt As DataTable = SqlRun.Query(objCnn, Nothing, "Select MemberID, MemberCode, MemberFirstName, MemberLastName From Members Where Deleted = 0 AND MemberCode = " & _
                                               args.Add(memberCode) & " Order By MemberID Limit 1", args)
            If dt.Rows.Count = 0 Then Return False
            Dim r As DataRow = dt.Rows(0)
            memberInfo = New clsMemberInfo
            memberInfo.iMemberID = CInt(r("MemberID"))
            memberInfo.szMemberCode = CStr(r("MemberCode"))
            memberInfo.szCustomerFirstName = If(IsDBNull(r("MemberFirstName")), "", CStr(r("MemberFirstName")))
            memberInfo.szCustomerLastName = If(IsDBNull(r("MemberLastName")), "", CStr(r("MemberLastName")))
            memberInfo.szCustomerFullName = Trim(memberInfo.szCustomerFirstName & " " & memberInfo.szCustomerLastName)
            Return True
        End Function

        ''' <summary>
        ''' True when the member may still use a promotion today: the number of other transactions of the sale
        ''' date that carry this member is below the limit of program property 153. Otherwise shows a message and
        ''' returns False.
        ''' </summary>
        Public Shared Function Member_CheckNumerOfUseInOneDay(ByVal objCnn As MySqlConnection, ByVal dbUtil As CDBUtil, ByVal transID As Integer, ByVal transComID As Integer, _
                                                              ByVal memberID As Integer) As Boolean
            Dim limit As Integer = pRoMiSeProgramProperty.ProgramPropertyFunction.GetProgramPropertyValue(FrontUtil.clsUtilData.POSProgramPropertyList, PROPERTY_MEMBER_USE_PER_DAY, 0)
            If limit <= 0 Then Return True
            Dim args As New SqlArgs
            Dim m As String = args.Add(memberID)
            Dim t As String = args.Add(transID)
            Dim c As String = args.Add(transComID)
            Dim d As String = args.Add(FrontUtil.clsUtilData.POSCurrentDate.Date)
            Dim used As Object = SqlRun.Scalar(objCnn, Nothing, "Select Count(*) From (" & _
                "Select TransactionID, ComputerID From OrderTransactionFront Where MemberDiscountID = " & m & " AND SaleDate = " & d & " AND TransactionStatusID NOT IN (3, 4) " & _
                " AND NOT (TransactionID = " & t & " AND ComputerID = " & c & ") UNION " & _
                "Select TransactionID, ComputerID From OrderTransaction Where MemberDiscountID = " & m & " AND SaleDate = " & d & " AND TransactionStatusID NOT IN (3, 4) " & _
                " AND NOT (TransactionID = " & t & " AND ComputerID = " & c & ")) u", args)
            If used IsNot Nothing AndAlso CInt(used) >= limit Then
                POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage.MessageDialog( _
                    FrontUtil.POSLanguageFunction.GetLanguageText(10, 37, "สมาชิกผู้นี้ใช้สิทธิ์ครบจำนวนครั้งต่อวันแล้ว") & " (" & limit & ")", _
                    FrontUtil.POSLanguageFunction.GetLanguageText(10, 6, "ผิดพลาด"), MessageBoxIcon.Exclamation)
                Return False
            End If
            Return True
        End Function
    End Class

End Namespace
