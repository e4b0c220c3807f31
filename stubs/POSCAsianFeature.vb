' Plain stand-in for the maker's POSCAsianFeature library: the member look-ups of one customer's
' system (POSCACFeature), answered by that partner's member service on another machine. The service
' cannot be reached from here, so every look-up fails with a message, the way the callers handle a
' service that does not answer; no member is ever made up.
Imports MySql.Data.MySqlClient

Namespace POSCAsianFeature

    Public Class POSCACFeature

        ''' <summary>Text given back when the partner's member service cannot be reached.</summary>
        Public Const MSG_SERVICE_NOT_REACHABLE As String = "The partner's member service cannot be reached. Member information is not available."

        ''' <summary>
        ''' Looks up a member and the member's privileges by member code at the partner's service.
        ''' The service is not reachable: returns False with the reason in resultText.
        ''' </summary>
        Public Shared Function GetCACMemberInfo(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, ByVal memberCode As String, _
                                                ByRef memberInfo As POSTypeClass.CAC_MemberAndPrivilegeInfo, ByRef resultText As String) As Boolean
            resultText = MSG_SERVICE_NOT_REACHABLE
            Return False
        End Function

        ''' <summary>
        ''' Lets the cashier search members at the partner's service. The service is not reachable:
        ''' returns False with the reason in resultText.
        ''' </summary>
        Public Shared Function SearchCACMemberInfo(ByVal dbUtil As POSMySQL.POSControl.CDBUtil, ByVal objCnn As MySqlConnection, _
                                                   ByRef memberInfo As POSTypeClass.CAC_MemberAndPrivilegeInfo, ByRef resultText As String) As Boolean
            resultText = MSG_SERVICE_NOT_REACHABLE
            Return False
        End Function

    End Class

End Namespace
