' Stand-in for the dialogs of the maker's FrontCenterObjectLib library, which is not to be had here: small
' working replacements (the class FrontObjLib of this namespace is in FrontCenterObjectLib.FrontObjLib.vb).
' The dialogs are real Forms whose buttons' Click does the work:
'   FormSearchMember / FormSearchStaff search the tables Members (with MemberGroup) and Staffs and hand
'   back the chosen row; FormPermissionKeyMember takes a member code keyed in by hand under the
'   authorization of a staff who holds the "ManualKeyMember" permission; FormCommentDlg picks the comment
'   products (Products of ProductSet 14, 15 or 16) of an order and a free-text comment; FormTouchKeyboard
'   is an on-screen keyboard for text entry.
' The head office is not reachable here: members are searched in the local database only.
Imports POSMySQL
Imports POSMySQL.POSControl
Imports POSTypeClass

Namespace FrontCenterObjectLib

    ''' <summary>Helpers shared by the dialogs of this library.</summary>
    Friend Class DialogUtil
        ''' <summary>Lays out a fixed dialog with OK and Cancel buttons at the bottom right.</summary>
        Friend Shared Sub SetupDialog(ByVal dlg As Form, ByVal title As String, ByVal clientSize As Size, ByVal cmdOK As Button, ByVal cmdCancel As Button)
            dlg.Text = title
            dlg.FormBorderStyle = FormBorderStyle.FixedDialog
            dlg.StartPosition = FormStartPosition.CenterScreen
            dlg.MaximizeBox = False
            dlg.MinimizeBox = False
            dlg.ClientSize = clientSize
            cmdOK.Name = "cmdOK"
            cmdOK.Text = "OK"
            cmdOK.SetBounds(clientSize.Width - 200, clientSize.Height - 46, 90, 34)
            cmdCancel.Name = "cmdCancel"
            cmdCancel.Text = "Cancel"
            cmdCancel.DialogResult = DialogResult.Cancel
            cmdCancel.SetBounds(clientSize.Width - 102, clientSize.Height - 46, 90, 34)
            dlg.Controls.Add(cmdOK)
            dlg.Controls.Add(cmdCancel)
            dlg.AcceptButton = cmdOK
            dlg.CancelButton = cmdCancel
        End Sub

        Friend Shared Function NewLabel(ByVal text As String, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer) As Label
            Dim lbl As New Label With {.Text = text}
            lbl.SetBounds(x, y, width, 22)
            Return lbl
        End Function

        Friend Shared Function NewListView(ByVal name As String, ByVal columns() As String, ByVal bounds As Rectangle) As ListView
            Dim lvw As New ListView With {.Name = name, .View = View.Details, .FullRowSelect = True, .MultiSelect = False, .HideSelection = False}
            lvw.Bounds = bounds
            For Each col As String In columns
                lvw.Columns.Add(col, (bounds.Width - 24) \ columns.Length)
            Next
            Return lvw
        End Function

        Friend Shared Function MemberInfoFromRow(ByVal memberRow As DataRow) As clsMemberInfo
            Dim info As New clsMemberInfo
            info.iMemberID = CInt(memberRow("MemberID"))
            info.szMemberCode = CStr(memberRow("MemberCode"))
            info.szCustomerFirstName = CStr(memberRow("MemberFirstName"))
            info.szCustomerLastName = CStr(memberRow("MemberLastName"))
            info.szCustomerFullName = (info.szCustomerFirstName & " " & info.szCustomerLastName).Trim()
            info.szMemberGroupName = CStr(memberRow("MemberGroupName"))
            Return info
        End Function

        Friend Const MEMBER_SELECT As String =
            "Select m.MemberID, m.MemberCode, m.MemberFirstName, m.MemberLastName, IfNull(g.MemberGroupName, '') As MemberGroupName " &
            "From Members m Left Join MemberGroup g On g.MemberGroupID = m.MemberGroupID Where m.Deleted = 0 "
    End Class

    ''' <summary>Searches members by code or name and hands back the chosen one in xOutMemberInfo.</summary>
    Public Class FormSearchMember
        Inherits Form

        Private ReadOnly _conn As MySqlConnection
        Private _result As New DataTable

        Public ReadOnly txtSearch As New TextBox With {.Name = "txtSearch"}
        Public WithEvents cmdSearch As New Button With {.Name = "cmdSearch", .Text = "Search"}
        Public ReadOnly lvwResult As ListView
        Public ReadOnly lblError As New Label With {.Name = "lblError", .ForeColor = Color.Red}
        Public WithEvents cmdOK As New Button
        Public ReadOnly cmdCancel As New Button

        ''' <summary>The chosen member, set when OK passes.</summary>
        Public xOutMemberInfo As New clsMemberInfo

        Public Sub New(ByVal objCnn As MySqlConnection, ByVal dbUtil As CDBUtil, ByVal shopID As Integer, ByVal searchFromHQ As Boolean)
            _conn = objCnn
            DialogUtil.SetupDialog(Me, "Search member", New Size(560, 420), cmdOK, cmdCancel)
            txtSearch.SetBounds(12, 12, 420, 24)
            cmdSearch.SetBounds(440, 10, 108, 30)
            lvwResult = DialogUtil.NewListView("lvwResult", New String() {"Code", "First name", "Last name", "Group"}, New Rectangle(12, 48, 536, 270))
            lblError.SetBounds(12, 324, 536, 22)
            Controls.AddRange(New Control() {txtSearch, cmdSearch, lvwResult, lblError})
        End Sub

        Private Sub cmdSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSearch.Click
            Dim args As New SqlArgs
            Dim word As String = args.Add("%" & txtSearch.Text.Trim() & "%")
            _result = SqlRun.Query(_conn, Nothing, DialogUtil.MEMBER_SELECT &
                "And (m.MemberCode Like " & word & " Or m.MemberFirstName Like " & word & " Or m.MemberLastName Like " & word & ") Order By m.MemberCode", args)
            lvwResult.Items.Clear()
            For Each r As DataRow In _result.Rows
                lvwResult.Items.Add(New ListViewItem(New String() {CStr(r("MemberCode")), CStr(r("MemberFirstName")), CStr(r("MemberLastName")), CStr(r("MemberGroupName"))}))
            Next
            lblError.Text = If(_result.Rows.Count = 0, "No member found.", "")
        End Sub

        Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
            If lvwResult.SelectedIndices.Count = 0 Then
                lblError.Text = "Please choose a member."
                Exit Sub
            End If
            xOutMemberInfo = DialogUtil.MemberInfoFromRow(_result.Rows(lvwResult.SelectedIndices(0)))
            DialogResult = DialogResult.OK
        End Sub
    End Class

    ''' <summary>Searches staff by code or name and hands back the chosen one in xOutStaffInfo.</summary>
    Public Class FormSearchStaff
        Inherits Form

        Private ReadOnly _conn As MySqlConnection
        Private _result As New DataTable

        Public ReadOnly txtSearch As New TextBox With {.Name = "txtSearch"}
        Public WithEvents cmdSearch As New Button With {.Name = "cmdSearch", .Text = "Search"}
        Public ReadOnly lvwResult As ListView
        Public ReadOnly lblError As New Label With {.Name = "lblError", .ForeColor = Color.Red}
        Public WithEvents cmdOK As New Button
        Public ReadOnly cmdCancel As New Button

        ''' <summary>The chosen staff, set when OK passes.</summary>
        Public xOutStaffInfo As New Data_StaffDetail

        Public Sub New(ByVal objCnn As MySqlConnection, ByVal dbUtil As CDBUtil, ByVal shopID As Integer)
            _conn = objCnn
            DialogUtil.SetupDialog(Me, "Search staff", New Size(560, 420), cmdOK, cmdCancel)
            txtSearch.SetBounds(12, 12, 420, 24)
            cmdSearch.SetBounds(440, 10, 108, 30)
            lvwResult = DialogUtil.NewListView("lvwResult", New String() {"Code", "First name", "Last name"}, New Rectangle(12, 48, 536, 270))
            lblError.SetBounds(12, 324, 536, 22)
            Controls.AddRange(New Control() {txtSearch, cmdSearch, lvwResult, lblError})
        End Sub

        Private Sub cmdSearch_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdSearch.Click
            Dim args As New SqlArgs
            Dim word As String = args.Add("%" & txtSearch.Text.Trim() & "%")
            _result = SqlRun.Query(_conn, Nothing,
                "Select StaffID, StaffCode, StaffFirstName, StaffLastName From Staffs Where Deleted = 0 " &
                "And (StaffCode Like " & word & " Or StaffFirstName Like " & word & " Or StaffLastName Like " & word & ") Order By StaffCode", args)
            lvwResult.Items.Clear()
            For Each r As DataRow In _result.Rows
                lvwResult.Items.Add(New ListViewItem(New String() {CStr(r("StaffCode")), CStr(r("StaffFirstName")), CStr(r("StaffLastName"))}))
            Next
            lblError.Text = If(_result.Rows.Count = 0, "No staff found.", "")
        End Sub

        Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
            If lvwResult.SelectedIndices.Count = 0 Then
                lblError.Text = "Please choose a staff."
                Exit Sub
            End If
            Dim r As DataRow = _result.Rows(lvwResult.SelectedIndices(0))
            xOutStaffInfo = New Data_StaffDetail
            xOutStaffInfo.iStaffID = CInt(r("StaffID"))
            xOutStaffInfo.szStaffCode = CStr(r("StaffCode"))
            xOutStaffInfo.szStaffFirstName = CStr(r("StaffFirstName"))
            xOutStaffInfo.szStaffLastName = CStr(r("StaffLastName"))
            DialogResult = DialogResult.OK
        End Sub
    End Class

    ''' <summary>
    ''' Takes a member code keyed in by hand. A staff who holds the "ManualKeyMember" permission authorizes
    ''' it with code and password and gives the reason; OK sets xOutMemberInfo, iSearchStaffID and szSearchReason.
    ''' </summary>
    Public Class FormPermissionKeyMember
        Inherits Form

        Public Const PERMISSION_NAME As String = "ManualKeyMember"

        Private ReadOnly _conn As MySqlConnection

        Public ReadOnly txtMemberCode As New TextBox With {.Name = "txtMemberCode"}
        Public ReadOnly txtStaffCode As New TextBox With {.Name = "txtStaffCode"}
        Public ReadOnly txtPassword As New TextBox With {.Name = "txtPassword", .UseSystemPasswordChar = True}
        Public ReadOnly txtReason As New TextBox With {.Name = "txtReason"}
        Public ReadOnly lblError As New Label With {.Name = "lblError", .ForeColor = Color.Red}
        Public WithEvents cmdOK As New Button
        Public ReadOnly cmdCancel As New Button

        ''' <summary>The member keyed in, set when OK passes.</summary>
        Public xOutMemberInfo As New clsMemberInfo
        ''' <summary>The staff who authorized the manual entry.</summary>
        Public iSearchStaffID As Integer = -1
        ''' <summary>The reason given for the manual entry.</summary>
        Public szSearchReason As String = ""

        Public Sub New(ByVal objCnn As MySqlConnection, ByVal dbUtil As CDBUtil, ByVal transactionID As Integer, ByVal computerID As Integer,
                       ByVal shopID As Integer, ByVal searchFromHQ As Boolean, ByVal ipServerHQ As String)
            _conn = objCnn
            DialogUtil.SetupDialog(Me, "Key in member", New Size(460, 250), cmdOK, cmdCancel)
            Dim y As Integer = 12
            For Each pair As KeyValuePair(Of String, TextBox) In New KeyValuePair(Of String, TextBox)() {
                    New KeyValuePair(Of String, TextBox)("Member code", txtMemberCode), New KeyValuePair(Of String, TextBox)("Staff code", txtStaffCode),
                    New KeyValuePair(Of String, TextBox)("Password", txtPassword), New KeyValuePair(Of String, TextBox)("Reason", txtReason)}
                Controls.Add(DialogUtil.NewLabel(pair.Key, 12, y + 3, 130))
                pair.Value.SetBounds(150, y, 298, 24)
                Controls.Add(pair.Value)
                y += 34
            Next
            lblError.SetBounds(12, y, 436, 22)
            Controls.Add(lblError)
        End Sub

        Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
            Dim args As New SqlArgs
            Dim member As DataTable = SqlRun.Query(_conn, Nothing, DialogUtil.MEMBER_SELECT & "And m.MemberCode = " & args.Add(txtMemberCode.Text.Trim()), args)
            If member.Rows.Count = 0 Then
                lblError.Text = "No member has this code."
                Exit Sub
            End If
            args = New SqlArgs
            Dim staff As DataTable = SqlRun.Query(_conn, Nothing,
                "Select s.StaffID From Staffs s Inner Join StaffPermission sp On sp.StaffRoleID = s.StaffRoleID " &
                "Where s.StaffCode = " & args.Add(txtStaffCode.Text.Trim()) & " And s.StaffPassword = " & args.Add(txtPassword.Text) &
                " And s.Deleted = 0 And sp.PermissionName = " & args.Add(PERMISSION_NAME), args)
            If staff.Rows.Count = 0 Then
                lblError.Text = "The staff code or password is not correct, or the staff has no permission."
                Exit Sub
            End If
            xOutMemberInfo = DialogUtil.MemberInfoFromRow(member.Rows(0))
            iSearchStaffID = CInt(staff.Rows(0)("StaffID"))
            szSearchReason = txtReason.Text.Trim()
            DialogResult = DialogResult.OK
        End Sub
    End Class

    ''' <summary>
    ''' Picks the comments of an order: the comment products (Products of ProductSet 14, 15 or 16, priced
    ''' from ProductPrice on the sale date) and a free-text comment. OK replaces the entries of the comment
    ''' list given and sets szOutManualComment.
    ''' </summary>
    Public Class FormCommentDlg
        Inherits Form

        Private ReadOnly _commentList As List(Of Data_CommentForOrder)
        Private ReadOnly _orderDetail As Data_OrderDetail
        Private ReadOnly _comments As DataTable

        Public ReadOnly chkComments As New CheckedListBox With {.Name = "chkComments", .CheckOnClick = True}
        Public ReadOnly txtManualComment As New TextBox With {.Name = "txtManualComment"}
        Public WithEvents cmdOK As New Button
        Public ReadOnly cmdCancel As New Button

        ''' <summary>The free-text comment, set when OK is clicked.</summary>
        Public szOutManualComment As String = ""

        Public Sub New(ByVal objCnn As MySqlConnection, ByVal dbUtil As CDBUtil, ByVal shopID As Integer, ByVal orderDetail As Data_OrderDetail,
                       ByVal transDetail As Data_TransactionDetail, ByVal commentList As List(Of Data_CommentForOrder), ByVal manualComment As String)
            _commentList = commentList
            _orderDetail = orderDetail
            Dim args As New SqlArgs
            Dim saleDate As String = args.Add(transDetail.SaleDate.Date)
            _comments = SqlRun.Query(objCnn, Nothing,
                "Select p.ProductID, p.ProductName, p.ProductSet, IfNull(Max(pp.ProductPrice), 0) As ProductPrice From Products p " &
                "Left Join ProductPrice pp On pp.ProductID = p.ProductID And pp.MainPrice = 1 And pp.FromDate <= " & saleDate & " And pp.ToDate >= " & saleDate & " " &
                "Where p.ProductSet In (14, 15, 16) And p.Deleted = 0 Group By p.ProductID, p.ProductName, p.ProductSet Order By p.ProductName", args)
            DialogUtil.SetupDialog(Me, "Comment", New Size(460, 420), cmdOK, cmdCancel)
            chkComments.SetBounds(12, 12, 436, 270)
            For Each r As DataRow In _comments.Rows
                Dim isChosen As Boolean = commentList.Exists(Function(c) c.iCommentID = CInt(r("ProductID")))
                chkComments.Items.Add(CStr(r("ProductName")), isChosen)
            Next
            Controls.Add(DialogUtil.NewLabel("Comment", 12, 295, 100))
            txtManualComment.SetBounds(120, 292, 328, 24)
            txtManualComment.Text = manualComment
            Controls.AddRange(New Control() {chkComments, txtManualComment})
        End Sub

        Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
            Dim chosen As New List(Of Data_CommentForOrder)
            For Each index As Integer In chkComments.CheckedIndices
                Dim r As DataRow = _comments.Rows(index)
                Dim productID As Integer = CInt(r("ProductID"))
                Dim kept As Data_CommentForOrder = _commentList.Find(Function(c) c.iCommentID = productID)
                If kept Is Nothing Then
                    kept = New Data_CommentForOrder
                    kept.iCommentID = productID
                    kept.fCommentAmount = 1
                    kept.fCommentPrice = CDec(r("ProductPrice"))
                    kept.iCommentOrderStatus = _orderDetail.iOrderStatus
                    kept.iCommentPrintStatus = 0
                End If
                chosen.Add(kept)
            Next
            _commentList.Clear()
            _commentList.AddRange(chosen)
            szOutManualComment = txtManualComment.Text.Trim()
            DialogResult = DialogResult.OK
        End Sub
    End Class

    ''' <summary>An on-screen keyboard: the keys write into the text box; OK hands the text back in szOutText.</summary>
    Public Class FormTouchKeyboard
        Inherits Form

        Private Const KEY_ROWS As String = "1234567890|QWERTYUIOP|ASDFGHJKL|ZXCVBNM"

        Public ReadOnly txtText As New TextBox With {.Name = "txtText"}
        Public WithEvents cmdOK As New Button
        Public ReadOnly cmdCancel As New Button

        ''' <summary>The text entered, set when OK is clicked.</summary>
        Public szOutText As String = ""

        Public Sub New(ByVal captionText As String, ByVal inputText As String)
            DialogUtil.SetupDialog(Me, captionText, New Size(560, 330), cmdOK, cmdCancel)
            txtText.SetBounds(12, 12, 536, 24)
            txtText.Text = inputText
            Controls.Add(txtText)
            Dim y As Integer = 48
            For Each keyRow As String In KEY_ROWS.Split("|"c)
                Dim x As Integer = 12
                For Each key As Char In keyRow
                    AddKey(key.ToString(), key.ToString(), x, y, 50)
                    x += 54
                Next
                y += 44
            Next
            AddKey("Space", " ", 12, y, 266)
            AddKey("Back", vbBack, 282, y, 104)
            AddKey("Clear", "", 390, y, 104)
        End Sub

        Private Sub AddKey(ByVal caption As String, ByVal value As String, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer)
            Dim key As New Button With {.Name = "cmdKey" & caption, .Text = caption, .Tag = value}
            key.SetBounds(x, y, width, 40)
            AddHandler key.Click, AddressOf Key_Click
            Controls.Add(key)
        End Sub

        Private Sub Key_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim value As String = CStr(CType(sender, Button).Tag)
            Select Case value
                Case ""
                    txtText.Text = ""
                Case vbBack
                    If txtText.Text.Length > 0 Then txtText.Text = txtText.Text.Substring(0, txtText.Text.Length - 1)
                Case Else
                    txtText.Text &= value
            End Select
        End Sub

        Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
            szOutText = txtText.Text
            DialogResult = DialogResult.OK
        End Sub
    End Class

End Namespace
