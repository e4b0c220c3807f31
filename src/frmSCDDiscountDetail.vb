Imports POSDiscountMySQL
Imports POSTypeClass
Imports clsAdjustFormAndControl
Imports POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage

Friend Class frmSCDDiscountDetail

    ''' <summary>
    ''' One person's entry. SCDID identifies the stored row within the transaction and computer pair
    ''' used for every database call.
    ''' </summary>
    Private Class SCDDetail_Data
        Public SCDID As Integer
        Public FirstName As String
        Public LastName As String
        Public CitizenID As String

        Public Shared Function NewSCDData(ByVal scdID As Integer, ByVal firstName As String, ByVal lastName As String, _
                                          ByVal citizenID As String) As SCDDetail_Data
            Dim scddetail As New SCDDetail_Data
            scddetail.SCDID = scdID
            scddetail.FirstName = firstName
            scddetail.LastName = lastName
            scddetail.CitizenID = citizenID
            Return scddetail
        End Function
    End Class

    Private _scdPromoID As Integer
    Private _transDetail As Data_TransactionDetail
    Private _clickCancel As Boolean
    Private _noSCDDetail As Integer

    Private clsVariable As ClassGlobalVariable
    Private Const FORM_WIDTH As Integer = 863
    Private Const FORM_HEIGHT As Integer = 559
    ''' <summary>
    ''' These positions must match the column order in cmlSCDDetail: 0 order number, 1 first name, 2
    ''' last name, 3 citizen ID, 4 edit, 5 delete.
    ''' </summary>
    Private Const POSITION_FIRSTNAME As Integer = 1
    Private Const POSITION_LASTNAME As Integer = 2
    Private Const POSITION_CITIZENID As Integer = 3
    Private Const POSITION_EDITDETAIL As Integer = 4
    Private Const POSITION_DELETEDETAIL As Integer = 5

    Private selEditIndex As Integer 'For Careting that Edit or Add SCDDetail. If selEditIndex is equal -1 meaning add new else edit SCDDetail
    Private scdDetailList As List(Of SCDDetail_Data)

    Public ReadOnly Property NoOfSCDDetail() As Integer
        Get
            Return _noSCDDetail
        End Get
    End Property

    Public ReadOnly Property TransactionDetail() As Data_TransactionDetail
        Get
            Return _transDetail
        End Get
    End Property


    Public Sub New(ByVal clsGlobalVariable As ClassGlobalVariable, ByVal transDetail As Data_TransactionDetail, _
                   ByVal promoID As Integer, ByVal canCancel As Boolean)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Me.BackColor = Color.Lavender
        clsVariable = clsGlobalVariable

        ' The base size of 863 by 559 is scaled to the current screen, and then every control is
        ' adjusted to match.
        Me.Size = AdjustForm.AdjustSizeByScreenResolution(New Size(FORM_WIDTH, FORM_HEIGHT))
        'Call adjust form and control again for each changing of objects inside
        AdjustForm.AdjustControlByScreenResolution(Me)

        _transDetail = transDetail
        _scdPromoID = promoID

        SetTextInControl()
    End Sub

    Private Sub frmSCDDiscountDetail_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Starts as True so any close other than Ok skips the count check.
        _clickCancel = True
        LoadCurrentSCDDetail()
        selEditIndex = -1 'Set Index for Add new SCDDetail
        txtFirstName.Select()
    End Sub

    'Formclosing event to prevent Enter key close the form if user not input enough NoOfSCD
    Private Sub frmSCDDiscountDetail_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' The count is enforced only after Ok clears _clickCancel. If the close is blocked, the
        ' flag stays False, so later closes are checked too until Cancel sets it again.
        If scdDetailList.Count < _noSCDDetail And Not _clickCancel Then
            MessageDialog((FrontUtil.POSLanguageFunction.GetLanguageText(69, 18, "Please add senior citizen information up to") + _
                          " " + CStr(_noSCDDetail) + FrontUtil.POSLanguageFunction.GetLanguageText(69, 19, " person(s).")), _
                          FrontUtil.POSLanguageFunction.GetLanguageText(16, 21, "Invalid Data"), MessageBoxIcon.Warning)
            e.Cancel = True
        End If
    End Sub

    'Sub Procedure for clear all text in controls in form
    Private Sub ClearAllControlTextBox()
        txtFirstName.Text = ""
        txtLastName.Text = ""
        txtCitizenID.Text = ""
    End Sub

    'Sub Procedure for Load current SCDDetail in Listview and create array list
    Private Sub LoadCurrentSCDDetail()
        Dim i As Integer
        ' The list and the table are rebuilt from the database on each load, so nothing carries
        ' over from an earlier opening.
        scdDetailList = New List(Of SCDDetail_Data)
        xptDisplaySCDDetail.TableModel.Rows.Clear()

        Dim dtbSCDDetail As DataTable = ListSCDDetail(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TransactionID, _transDetail.ComputerID)
        'If number of SCDDetail equal 0 show input number of SCD form
        If dtbSCDDetail.Rows.Count = 0 Then
            ' With no saved rows there is no count yet, so the count is asked for first. Otherwise
            ' the number of saved rows becomes the limit.
            Dim frmSCD As New frmNumberOfSCD(clsVariable, _transDetail)
            frmSCD.ShowDialog()

            ' Cancelling the count prompt leaves this dialog through the Cancel path.
            If frmSCD.ClickCancel Then
                'Call cancel procedure for escape this form
                _noSCDDetail = 0
                cmdCancel.PerformClick()
            End If
            _noSCDDetail = frmSCD.NoOfSCDDetail
        Else
            _noSCDDetail = dtbSCDDetail.Rows.Count
        End If

        'set Text for NoOfSCD textbox
        txtNoOfSCD.Text = CStr(_noSCDDetail)

        For i = 0 To dtbSCDDetail.Rows.Count - 1
            ' DBNull is replaced with "" in the table itself because CStr on DBNull throws. Name
            ' and ID fields can therefore be read as strings below.
            If IsDBNull(dtbSCDDetail.Rows(i)("FirstName")) Then dtbSCDDetail.Rows(i)("FirstName") = ""
            If IsDBNull(dtbSCDDetail.Rows(i)("LastName")) Then dtbSCDDetail.Rows(i)("LastName") = ""
            If IsDBNull(dtbSCDDetail.Rows(i)("CitizenID")) Then dtbSCDDetail.Rows(i)("CitizenID") = ""

            'Add data from database to array
            scdDetailList.Add(SCDDetail_Data.NewSCDData(CInt(dtbSCDDetail.Rows(i)("SCDID")), CStr(dtbSCDDetail.Rows(i)("FirstName")), _
                                                        CStr(dtbSCDDetail.Rows(i)("LastName")), CStr(dtbSCDDetail.Rows(i)("CitizenID"))))
            'Add data from database into Listview
            InsertDataIntoTableListview(CStr(dtbSCDDetail.Rows(i)("FirstName")), CStr(dtbSCDDetail.Rows(i)("LastName")), _
                                        CStr(dtbSCDDetail.Rows(i)("CitizenID")))
        Next

    End Sub

    'Sub Procedure for insert new SCDDetail into Table Listview
    Private Sub InsertDataIntoTableListview(ByVal firstName As String, ByVal lastName As String, ByVal citizenID As String)
        Dim row As XPTable.Models.Row = New XPTable.Models.Row

        ' The order number is the list count at the time of the call, so the list entry must be
        ' added before this row. For example, adding a third person to a list of two shows "3.".
        row.Cells.Add(New XPTable.Models.Cell(CStr(scdDetailList.Count) & "."))
        row.Cells.Add(New XPTable.Models.Cell(firstName))
        row.Cells.Add(New XPTable.Models.Cell(lastName))
        row.Cells.Add(New XPTable.Models.Cell(citizenID))
        row.Cells.Add(New XPTable.Models.Cell(FrontUtil.POSLanguageFunction.GetLanguageText(69, 10, "Edit")))
        row.Cells.Add(New XPTable.Models.Cell(FrontUtil.POSLanguageFunction.GetLanguageText(69, 11, "Delete")))

        xptDisplaySCDDetail.TableModel.Rows.Add(row)
    End Sub

    'Sub Procedure for Set text for all controls in this form
    Private Sub SetTextInControl()
        txtColFirstName.Text = FrontUtil.POSLanguageFunction.GetLanguageText(69, 1, "First Name")
        txtColLastName.Text = FrontUtil.POSLanguageFunction.GetLanguageText(69, 2, "Last Name")
        txtColCitizenID.Text = FrontUtil.POSLanguageFunction.GetLanguageText(69, 3, "Citizen ID")
        cmdColEditDetail.Text = ""
        cmdColDeleteDetail.Text = ""

        lblFirstName.Text = FrontUtil.POSLanguageFunction.GetLanguageText(69, 4, "First Name")
        lblLastName.Text = FrontUtil.POSLanguageFunction.GetLanguageText(69, 5, "Last Name")
        lblCitizenID.Text = FrontUtil.POSLanguageFunction.GetLanguageText(69, 6, "Citizen ID")

        xcmdOk.Text = FrontUtil.POSLanguageFunction.GetLanguageText(69, 17, "Ok")
        cmdCancel.Text = FrontUtil.POSLanguageFunction.GetLanguageText(69, 7, "Close")
        cmdAddUpdateSCDDetail.Text = FrontUtil.POSLanguageFunction.GetLanguageText(69, 8, "Submit")

        lblHeader.Text = FrontUtil.POSLanguageFunction.GetLanguageText(69, 9, "SCD Detail")
        Me.Text = FrontUtil.POSLanguageFunction.GetLanguageText(69, 9, "SCD Detail")
    End Sub

    'Function for check valid data input by user in control before add SCDDetail
    Private Function CheckValidDataForAddSCDDetail() As Boolean
        'If user input more numbers of SCDDetail equal displaying a message
        If scdDetailList.Count >= _noSCDDetail And selEditIndex = -1 Then
            ' The limit only blocks adding. An edit leaves the count unchanged, so it passes even
            ' when the list is full.
            MessageDialog((FrontUtil.POSLanguageFunction.GetLanguageText(69, 20, "Can not add senior citizen more than") + " " + CStr(_noSCDDetail)), _
                          FrontUtil.POSLanguageFunction.GetLanguageText(16, 21, "Invalid Data"), MessageBoxIcon.Warning)
            Return False
        End If

        'Check valid Text in txtFirstName
        If Trim(txtFirstName.Text) = "" Then
            MessageDialog(FrontUtil.POSLanguageFunction.GetLanguageText(69, 13, "Please input name."), _
                          FrontUtil.POSLanguageFunction.GetLanguageText(16, 21, "Invalid Data"), MessageBoxIcon.Warning)
            txtFirstName.Select()
            Return False
        End If

        'Check valid Text in CitizenID
        If Trim(txtCitizenID.Text) = "" Then
            MessageDialog(FrontUtil.POSLanguageFunction.GetLanguageText(69, 14, "Please input citizen ID."), _
                          FrontUtil.POSLanguageFunction.GetLanguageText(16, 21, "Invalid Data"), MessageBoxIcon.Warning)
            txtCitizenID.Select()
            Return False
        End If

        ' The trimmed text is written back so the insert, the table and the list all receive the
        ' same trimmed values. The last name may be left empty.
        txtFirstName.Text = Trim(txtFirstName.Text)
        txtLastName.Text = Trim(txtLastName.Text)
        txtCitizenID.Text = Trim(txtCitizenID.Text)

        Return True

    End Function

    'Procedure to Add/Update Discount Detail when user click button "AddUpdate Detail"
    Private Sub cmdAddUpdateSCDDetail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddUpdateSCDDetail.Click
        Dim nextSCDID As Integer
        Dim tempSCDDetail As SCDDetail_Data

        ' Validation runs before any database call, so invalid input leaves the stored rows
        ' untouched.
        If Not CheckValidDataForAddSCDDetail() Then Exit Sub 'do noting if user input invalid data

        'If selEditIndex equal -1 meaning add new discount detail
        If selEditIndex = -1 Then
            'get next SCDID
            nextSCDID = 1
            ' Picks the smallest positive SCDID not yet in the list, so IDs freed by deletes are
            ' reused. For example, with IDs 1, 2 and 4 present, the new entry gets 3.
            Do While scdDetailList.Exists(Function(scd) scd.SCDID = nextSCDID)
                nextSCDID += 1
            Loop

        Else : 'meaning edit discount detail
            ' selEditIndex is a row index into both scdDetailList and the table rows. The two stay
            ' aligned because adds append to both and deletes remove the same index from both.
            tempSCDDetail = scdDetailList(selEditIndex)
            nextSCDID = tempSCDDetail.SCDID

            'Delete SCDDetail followed by SCDID
            POSDiscountMySQL.DeleteSCDDetail(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TransactionID, _
                            _transDetail.ComputerID, nextSCDID)

        End If

        'Insert SCDDetail to TransactionSCDDetail
        InsertDataInSCDDetail(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TransactionID, _
                              _transDetail.ComputerID, nextSCDID, txtFirstName.Text, txtLastName.Text, _
                              txtCitizenID.Text, _scdPromoID)

        'if selEditIndex <> -1 meaning edit Discount Detail
        If selEditIndex <> -1 Then
            'Edit SCDDetail in Table Listview
            xptDisplaySCDDetail.TableModel.Rows(selEditIndex).Cells(POSITION_FIRSTNAME).Text = txtFirstName.Text
            xptDisplaySCDDetail.TableModel.Rows(selEditIndex).Cells(POSITION_LASTNAME).Text = txtLastName.Text
            xptDisplaySCDDetail.TableModel.Rows(selEditIndex).Cells(POSITION_CITIZENID).Text = txtCitizenID.Text

            'Edit SCDDetail in Array
            tempSCDDetail = scdDetailList(selEditIndex)
            tempSCDDetail.FirstName = txtFirstName.Text
            tempSCDDetail.LastName = txtLastName.Text
            tempSCDDetail.CitizenID = txtCitizenID.Text

        Else : 'Add Discount Detail
            'Add SCDDetail in Array
            scdDetailList.Add(SCDDetail_Data.NewSCDData(nextSCDID, txtFirstName.Text, txtLastName.Text, _
                                                        txtCitizenID.Text))

            'Add SCDDetail in Table Listview
            InsertDataIntoTableListview(txtFirstName.Text, txtLastName.Text, txtCitizenID.Text)
        End If

        'Disable add new SCDDetail button if number of SCDDetail = SCDDetail that show in form
        If _noSCDDetail = xptDisplaySCDDetail.TableModel.Rows.Count Then
            ' Adding stops once the table holds the declared number of people. Edit and delete
            ' enable the button again so an entry can still be changed.
            cmdAddUpdateSCDDetail.Enabled = False
        Else : cmdAddUpdateSCDDetail.Enabled = True
        End If

        ClearAllControlTextBox()
        ' Returns the form to add mode after every save.
        selEditIndex = -1 'Set Index for Add new SCDDetail
        txtFirstName.Select()
    End Sub

    'Sub Procedure for Edit SCD Detail
    Private Sub EditSCDDetail(ByVal row As Integer)
        ' The row index from the table is used directly as the list index. This relies on the two
        ' keeping the same order.
        Dim tempSCDDetail As SCDDetail_Data = scdDetailList(row)

        txtFirstName.Text = tempSCDDetail.FirstName
        txtLastName.Text = tempSCDDetail.LastName
        txtCitizenID.Text = tempSCDDetail.CitizenID

        ' The button is enabled here because it may have been disabled at the limit, and an edit
        ' must still be savable.
        cmdAddUpdateSCDDetail.Enabled = True
        selEditIndex = row  'Set new index of SCDDetail to edit
        txtFirstName.Select()
    End Sub

    'Sub Procedure for delete scd
    Private Sub DeleteSCDDetail(ByVal row As Integer)
        If ConfirmDialog(FrontUtil.POSLanguageFunction.GetLanguageText(69, 15, "Do you want to delete selected data?"), _
                         FrontUtil.POSLanguageFunction.GetLanguageText(69, 16, "Delete Confirmation")) = Windows.Forms.DialogResult.No Then
            Exit Sub
        End If
        ' The database row is removed only after confirmation, and it is matched by SCDID, not by
        ' position.
        Dim tempSCDDetail As SCDDetail_Data = scdDetailList(row)
        POSDiscountMySQL.DeleteSCDDetail(clsVariable.POSDBUtil, clsVariable.POSConn, _transDetail.TransactionID, _
                        _transDetail.ComputerID, tempSCDDetail.SCDID)
        scdDetailList.RemoveAt(row)
        xptDisplaySCDDetail.TableModel.Rows.RemoveAt(row)
        For i As Integer = row To xptDisplaySCDDetail.TableModel.Rows.Count - 1
            xptDisplaySCDDetail.TableModel.Rows(i).Cells(0).Text = CStr(i + 1) & "."
        Next

        ClearAllControlTextBox()
        cmdAddUpdateSCDDetail.Enabled = True
        ' Leaves edit mode, so a pending edit of a deleted row cannot be saved to a shifted index.
        selEditIndex = -1
    End Sub

    'Procedure when user click button edit or delete discount detail in Table Listview
    Private Sub xptDisplaySCDDetail_CellButtonClicked(ByVal sender As Object, ByVal e As XPTable.Events.CellButtonEventArgs) Handles xptDisplaySCDDetail.CellButtonClicked
        ' e.Column is compared against the POSITION constants, so the buttons depend on that
        ' column order.
        Select Case e.Column
            Case POSITION_EDITDETAIL
                'Edit SCD Detail
                EditSCDDetail(e.Cell.Row.Index)

            Case POSITION_DELETEDETAIL
                'Delete SCD Detail
                DeleteSCDDetail(e.Cell.Row.Index)

        End Select
    End Sub

    'A sub procedure for move to next textbox on keyboard when user press enter key to accept
    Private Sub txtSCDDetail_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtFirstName.KeyPress, txtLastName.KeyPress, txtCitizenID.KeyPress
        Dim KeyAscii As Char = e.KeyChar
        ' Enter moves to the next field only when the current one has text. From the citizen ID it
        ' moves to the Add button rather than saving.
        If KeyAscii = ControlChars.Cr Then
            If sender Is txtFirstName Then
                If Trim(txtFirstName.Text) <> "" Then
                    txtLastName.Select()
                End If
            ElseIf sender Is txtLastName Then
                If Trim(txtLastName.Text) <> "" Then
                    txtCitizenID.Select()
                End If
            ElseIf sender Is txtCitizenID Then
                If Trim(txtCitizenID.Text) <> "" Then
                    cmdAddUpdateSCDDetail.Select()
                End If
            End If
        End If
    End Sub

    'Sub procedure when user click en button "OK"
    Private Sub xcmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdOk.Click
        ' Clearing the flag makes FormClosing check that enough people have been entered.
        _clickCancel = False
        Me.Close()
    End Sub

    'Sub procedure when user click en button "Cancel"
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        _clickCancel = True
        ' Callers that read NoOfSCDDetail after a cancel see 0.
        _noSCDDetail = 0
        Me.Close()
    End Sub
End Class
