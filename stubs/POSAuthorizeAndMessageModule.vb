' Stand-in for the maker's POSAuthorizeAndMessageModule library, which is not to be had here: a small
' working replacement. POSFrontAuthorizeAndMessage shows the message and confirm dialogs and checks staff
' permission and authorization against the database:
'   Staffs (StaffID, StaffCode, StaffPassword, StaffFirstName, StaffLastName, StaffRoleID, Deleted),
'   StaffPermission (StaffRoleID, PermissionName): the permissions that a staff role holds,
'   ReasonDetail (ReasonID, ReasonGroupID, ReasonText, Deleted): the reasons offered for a kind of authorization.
' The dialogs are real Forms; their buttons' Click does the work.
Imports POSMySQL
Imports POSMySQL.POSControl
Imports POSTypeClass

Namespace POSAuthorizeAndMessageModule

    ''' <summary>Message and confirm dialogs, staff permission checks and authorization dialogs.</summary>
    Public Class POSFrontAuthorizeAndMessage

        ''' <summary>Kinds of authorization, used as the reason group of the dialog.</summary>
        Public Enum POSActionAuthorizeType
            SkipServiceCharge = 11
        End Enum

        ''' <summary>Most milliseconds that a card reader takes to enter a whole member code.</summary>
        Public Const CARD_READER_INPUT_MILLISECONDS As Integer = 1000

        ''' <summary>Shows a message with an OK button.</summary>
        Public Shared Sub MessageDialog(ByVal messageText As String, ByVal captionText As String, ByVal icon As MessageBoxIcon)
            Using dlg As New FormMessageDialog(messageText, captionText, icon, False)
                dlg.ShowDialog()
            End Using
        End Sub

        ''' <summary>Asks a question; returns DialogResult.Yes or DialogResult.No.</summary>
        Public Shared Function ConfirmDialog(ByVal messageText As String, ByVal captionText As String) As DialogResult
            Using dlg As New FormMessageDialog(messageText, captionText, MessageBoxIcon.Question, True)
                If dlg.ShowDialog() = DialogResult.Yes Then Return DialogResult.Yes
                Return DialogResult.No
            End Using
        End Function

        ''' <summary>
        ''' True when the staff's role holds the permission (a name, or an enum value whose name is the
        ''' permission). When it does not and showMessage is set, the message is shown.
        ''' </summary>
        Public Shared Function StaffHasThisPermission(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffID As Integer,
                                                      ByVal permission As Object, ByVal titleText As String, ByVal messageText As String,
                                                      ByVal showMessage As Boolean) As Boolean
            Dim args As New SqlArgs
            Dim dt As DataTable = SqlRun.Query(objCnn, Nothing,
                "Select Count(*) As PermissionCount From Staffs s Inner Join StaffPermission sp On sp.StaffRoleID = s.StaffRoleID " &
                "Where s.StaffID = " & args.Add(staffID) & " And s.Deleted = 0 And sp.PermissionName = " & args.Add(permission.ToString()), args)
            If CInt(dt.Rows(0)("PermissionCount")) > 0 Then Return True
            If showMessage Then MessageDialog(messageText, titleText, MessageBoxIcon.Exclamation)
            Return False
        End Function

        ''' <summary>Fills the staff part of the authorize data (ID, code, names, role) from the staff's row.</summary>
        Public Shared Sub SetAuthorizeStaffData(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffID As Integer,
                                                ByRef authorizeData As Data_POSAuthorize)
            If authorizeData Is Nothing Then authorizeData = NewAuthorizeData()
            Dim args As New SqlArgs
            Dim dt As DataTable = SqlRun.Query(objCnn, Nothing, "Select * From Staffs Where StaffID = " & args.Add(staffID), args)
            If dt.Rows.Count = 0 Then
                authorizeData.AuthorizeStaffID = -1
                Exit Sub
            End If
            FillStaff(authorizeData, dt.Rows(0))
        End Sub

        ''' <summary>
        ''' Asks for the reason of an action from the reasons of the group (and free text). A cancelled
        ''' dialog gives no reason ID and an empty reason text.
        ''' </summary>
        Public Shared Function AuthorizeReason(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal reasonGroupID As Integer) As Data_POSAuthorize
            Using dlg As New FormAuthorize(objCnn, 0, "", "", False, False, True, True, reasonGroupID)
                If dlg.ShowDialog() <> DialogResult.OK Then Return NewAuthorizeData()
                Return dlg.AuthorizeData
            End Using
        End Function

        ''' <summary>
        ''' Shows the authorization dialog: a staff whose role holds the permission keys in code and
        ''' password (with requirePassword off, an empty code confirms as the current staff). Cancel gives
        ''' AuthorizeStaffID -1.
        ''' </summary>
        Public Shared Function AuthorizeStaffPermission(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffID As Integer,
                                                        ByVal permission As Object, ByVal requirePassword As Boolean, ByVal requireReason As Boolean,
                                                        ByVal reasonGroupID As Integer) As Data_POSAuthorize
            Dim showReason As Boolean = requireReason OrElse reasonGroupID > 0
            Using dlg As New FormAuthorize(objCnn, staffID, permission.ToString(), "", True, requirePassword, showReason, requireReason, reasonGroupID)
                If dlg.ShowDialog() <> DialogResult.OK Then Return NewAuthorizeData()
                Return dlg.AuthorizeData
            End Using
        End Function

        ''' <summary>
        ''' Authorizes a function for the staff: a staff who holds the permission passes (asked for a
        ''' reason when inputReason is set). Otherwise, with askAuthorize set, another staff may authorize
        ''' in the dialog; without it the message is shown. A refusal gives AuthorizeStaffID -1.
        ''' </summary>
        Public Shared Function StaffAutorizeThisFunction(ByVal dbUtil As CDBUtil, ByVal objCnn As MySqlConnection, ByVal staffID As Integer,
                                                         ByVal permission As Object, ByVal titleText As String, ByVal messageText As String,
                                                         ByVal askAuthorize As Boolean, ByVal inputReason As Boolean, ByVal requireReason As Boolean,
                                                         ByVal reasonGroupID As Integer) As Data_POSAuthorize
            If StaffHasThisPermission(dbUtil, objCnn, staffID, permission, titleText, messageText, False) Then
                Dim result As Data_POSAuthorize = NewAuthorizeData()
                If inputReason Then
                    Using dlg As New FormAuthorize(objCnn, staffID, "", messageText, False, False, True, requireReason, reasonGroupID)
                        dlg.Text = titleText
                        If dlg.ShowDialog() <> DialogResult.OK Then Return NewAuthorizeData()
                        result = dlg.AuthorizeData
                    End Using
                End If
                SetAuthorizeStaffData(dbUtil, objCnn, staffID, result)
                Return result
            End If
            If Not askAuthorize Then
                MessageDialog(messageText, titleText, MessageBoxIcon.Exclamation)
                Return NewAuthorizeData()
            End If
            Using dlg As New FormAuthorize(objCnn, staffID, permission.ToString(), messageText, True, True, inputReason, requireReason, reasonGroupID)
                dlg.Text = titleText
                If dlg.ShowDialog() <> DialogResult.OK Then Return NewAuthorizeData()
                Return dlg.AuthorizeData
            End Using
        End Function

        ''' <summary>
        ''' In locked member input a member code must come from a card reader: true when the code was
        ''' entered within CARD_READER_INPUT_MILLISECONDS of its first character.
        ''' </summary>
        Public Shared Function CheckLockKeyInputMemberTime(ByVal inputStartTime As Date) As Boolean
            Return (Now - inputStartTime).TotalMilliseconds <= CARD_READER_INPUT_MILLISECONDS
        End Function

        ''' <summary>
        ''' The code in a magnetic card track ("%code^...?" or ";code=...?"); other text is returned trimmed.
        ''' </summary>
        Public Shared Function ReadTextFromMagneticCardReader(ByVal inputText As String) As String
            Dim text As String = If(inputText, "").Trim()
            If text.StartsWith("%") OrElse text.StartsWith(";") Then
                text = text.Substring(1)
                Dim stopAt As Integer = text.IndexOfAny(New Char() {"^"c, "="c, "?"c})
                If stopAt >= 0 Then text = text.Substring(0, stopAt)
            End If
            Return text.Trim()
        End Function

        Friend Shared Function NewAuthorizeData() As Data_POSAuthorize
            Dim data As New Data_POSAuthorize
            data.AuthorizeStaffID = -1
            data.ReasonID = New Integer() {}
            Return data
        End Function

        Friend Shared Sub FillStaff(ByVal data As Data_POSAuthorize, ByVal staffRow As DataRow)
            data.AuthorizeStaffID = CInt(staffRow("StaffID"))
            data.AuthorizeStaffCode = CStr(staffRow("StaffCode"))
            data.AuthorizeStaffFirstName = CStr(staffRow("StaffFirstName"))
            data.AuthorizeStaffLastName = CStr(staffRow("StaffLastName"))
            data.AuthorizeStaffRoleID = CInt(staffRow("StaffRoleID"))
        End Sub
    End Class

    ''' <summary>A message (OK) or question (Yes / No) dialog.</summary>
    Public Class FormMessageDialog
        Inherits Form

        Public ReadOnly lblMessage As New Label
        Public ReadOnly cmdOK As New Button
        Public ReadOnly cmdNo As New Button

        Public Sub New(ByVal messageText As String, ByVal captionText As String, ByVal icon As MessageBoxIcon, ByVal isQuestion As Boolean)
            Text = captionText
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterScreen
            MaximizeBox = False
            MinimizeBox = False
            ClientSize = New Size(420, 160)
            Dim pic As New PictureBox
            pic.SetBounds(12, 12, 32, 32)
            Select Case icon
                Case MessageBoxIcon.Error
                    pic.Image = SystemIcons.Error.ToBitmap()
                Case MessageBoxIcon.Question
                    pic.Image = SystemIcons.Question.ToBitmap()
                Case MessageBoxIcon.Exclamation
                    pic.Image = SystemIcons.Exclamation.ToBitmap()
                Case MessageBoxIcon.Information
                    pic.Image = SystemIcons.Information.ToBitmap()
            End Select
            lblMessage.Name = "lblMessage"
            lblMessage.Text = messageText
            lblMessage.SetBounds(56, 12, 352, 90)
            cmdOK.Name = "cmdOK"
            cmdNo.Name = "cmdNo"
            If isQuestion Then
                cmdOK.Text = "Yes"
                cmdOK.DialogResult = DialogResult.Yes
                cmdNo.Text = "No"
                cmdNo.DialogResult = DialogResult.No
                cmdOK.SetBounds(220, 114, 90, 34)
                cmdNo.SetBounds(318, 114, 90, 34)
                Controls.Add(cmdNo)
                CancelButton = cmdNo
            Else
                cmdOK.Text = "OK"
                cmdOK.DialogResult = DialogResult.OK
                cmdOK.SetBounds(318, 114, 90, 34)
                CancelButton = cmdOK
            End If
            AcceptButton = cmdOK
            Controls.AddRange(New Control() {pic, lblMessage, cmdOK})
        End Sub
    End Class

    ''' <summary>
    ''' The authorization dialog: staff code and password of a staff who holds the permission, and the
    ''' reasons of the group with a free-text reason. OK fills AuthorizeData when the input passes.
    ''' </summary>
    Public Class FormAuthorize
        Inherits Form

        Private ReadOnly _conn As MySqlConnection
        Private ReadOnly _currentStaffID As Integer
        Private ReadOnly _permission As String
        Private ReadOnly _askStaff As Boolean
        Private ReadOnly _requirePassword As Boolean
        Private ReadOnly _showReason As Boolean
        Private ReadOnly _requireReason As Boolean
        Private ReadOnly _reasons As New DataTable

        Public ReadOnly lblMessage As New Label
        Public ReadOnly txtStaffCode As New TextBox
        Public ReadOnly txtPassword As New TextBox
        Public ReadOnly chkReasons As New CheckedListBox
        Public ReadOnly txtReason As New TextBox
        Public ReadOnly lblError As New Label
        Public WithEvents cmdOK As New Button
        Public ReadOnly cmdCancel As New Button

        ''' <summary>The staff and reasons given, set when OK passes.</summary>
        Public AuthorizeData As Data_POSAuthorize = POSFrontAuthorizeAndMessage.NewAuthorizeData()

        Public Sub New(ByVal objCnn As MySqlConnection, ByVal currentStaffID As Integer, ByVal permission As String, ByVal messageText As String,
                       ByVal askStaff As Boolean, ByVal requirePassword As Boolean, ByVal showReason As Boolean, ByVal requireReason As Boolean,
                       ByVal reasonGroupID As Integer)
            _conn = objCnn
            _currentStaffID = currentStaffID
            _permission = permission
            _askStaff = askStaff
            _requirePassword = requirePassword
            _showReason = showReason
            _requireReason = requireReason
            Text = If(askStaff, "Authorize", "Reason")
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterScreen
            MaximizeBox = False
            MinimizeBox = False
            ClientSize = New Size(420, 400)
            Dim y As Integer = 12
            lblMessage.Text = messageText
            lblMessage.SetBounds(12, y, 396, 36)
            Controls.Add(lblMessage)
            y += 40
            If askStaff Then
                Dim lblCode As New Label With {.Text = If(requirePassword, "Staff code", "Staff code (empty: current staff)")}
                lblCode.SetBounds(12, y + 3, 150, 20)
                txtStaffCode.Name = "txtStaffCode"
                txtStaffCode.SetBounds(170, y, 238, 24)
                y += 32
                Dim lblPassword As New Label With {.Text = "Password"}
                lblPassword.SetBounds(12, y + 3, 150, 20)
                txtPassword.Name = "txtPassword"
                txtPassword.UseSystemPasswordChar = True
                txtPassword.SetBounds(170, y, 238, 24)
                y += 36
                Controls.AddRange(New Control() {lblCode, txtStaffCode, lblPassword, txtPassword})
            End If
            If showReason Then
                Dim args As New SqlArgs
                _reasons = SqlRun.Query(objCnn, Nothing,
                    "Select ReasonID, ReasonText From ReasonDetail Where ReasonGroupID = " & args.Add(reasonGroupID) & " And Deleted = 0 Order By ReasonID", args)
                chkReasons.Name = "chkReasons"
                chkReasons.CheckOnClick = True
                For Each r As DataRow In _reasons.Rows
                    chkReasons.Items.Add(CStr(r("ReasonText")))
                Next
                chkReasons.SetBounds(12, y, 396, 140)
                y += 146
                Dim lblReason As New Label With {.Text = "Reason"}
                lblReason.SetBounds(12, y + 3, 150, 20)
                txtReason.Name = "txtReason"
                txtReason.SetBounds(170, y, 238, 24)
                y += 32
                Controls.AddRange(New Control() {chkReasons, lblReason, txtReason})
            End If
            lblError.Name = "lblError"
            lblError.ForeColor = Color.Red
            lblError.SetBounds(12, y, 396, 36)
            y += 40
            cmdOK.Name = "cmdOK"
            cmdOK.Text = "OK"
            cmdOK.SetBounds(220, y, 90, 34)
            cmdCancel.Name = "cmdCancel"
            cmdCancel.Text = "Cancel"
            cmdCancel.DialogResult = DialogResult.Cancel
            cmdCancel.SetBounds(318, y, 90, 34)
            Controls.AddRange(New Control() {lblError, cmdOK, cmdCancel})
            AcceptButton = cmdOK
            CancelButton = cmdCancel
            ClientSize = New Size(420, y + 46)
        End Sub

        Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
            Dim data As Data_POSAuthorize = POSFrontAuthorizeAndMessage.NewAuthorizeData()
            If _askStaff Then
                Dim staff As DataTable
                Dim args As New SqlArgs
                If txtStaffCode.Text.Trim() = "" AndAlso Not _requirePassword Then
                    staff = SqlRun.Query(_conn, Nothing, "Select * From Staffs Where StaffID = " & args.Add(_currentStaffID) & " And Deleted = 0", args)
                Else
                    staff = SqlRun.Query(_conn, Nothing,
                        "Select * From Staffs Where StaffCode = " & args.Add(txtStaffCode.Text.Trim()) & " And StaffPassword = " & args.Add(txtPassword.Text) & " And Deleted = 0", args)
                End If
                If staff.Rows.Count = 0 Then
                    lblError.Text = "The staff code or password is not correct."
                    Exit Sub
                End If
                POSFrontAuthorizeAndMessage.FillStaff(data, staff.Rows(0))
                If _permission <> "" AndAlso Not POSFrontAuthorizeAndMessage.StaffHasThisPermission(Nothing, _conn, data.AuthorizeStaffID, _permission, "", "", False) Then
                    lblError.Text = "This staff has no permission for this function."
                    Exit Sub
                End If
            End If
            If _showReason Then
                Dim ids As New List(Of Integer)
                Dim texts As New List(Of String)
                For Each index As Integer In chkReasons.CheckedIndices
                    ids.Add(CInt(_reasons.Rows(index)("ReasonID")))
                    texts.Add(CStr(_reasons.Rows(index)("ReasonText")))
                Next
                data.ReasonText = txtReason.Text.Trim()
                If data.ReasonText <> "" Then texts.Add(data.ReasonText)
                If _requireReason AndAlso texts.Count = 0 Then
                    lblError.Text = "Please give a reason."
                    Exit Sub
                End If
                data.ReasonID = ids.ToArray()
                data.AllReasonText = String.Join(", ", texts)
            End If
            AuthorizeData = data
            DialogResult = DialogResult.OK
        End Sub
    End Class

End Namespace
