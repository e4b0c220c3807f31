' Asks the cashier how many customers on a transaction detail are senior citizens, and returns
' that count to the caller. The constructor sizes the dialog, localizes its text and keeps the
' detail. Load limits the spinner to 1 through the detail's customer count. OK validates the
' value, stores it and clears the cancel flag before closing. The caller should read ClickCancel
' first and use NoOfSCDDetail only when it is False.
Imports POSTypeClass
Imports FrontUtil
Imports POSAuthorizeAndMessageModule.POSFrontAuthorizeAndMessage
Imports clsAdjustFormAndControl.AdjustForm
Friend Class frmNumberOfSCD
    Private _transDetail As Data_TransactionDetail
    ''' <summary>
    ''' Starts True and is cleared only by a validated OK, so closing the window any other way
    ''' counts as a cancel.
    ''' </summary>
    Private _clickCancel As Boolean

    ''' <summary>
    ''' Holds zero until OK succeeds.
    ''' </summary>
    Private _noSCDDetail As Integer
    Public ReadOnly Property ClickCancel() As Boolean
        Get
            Return _clickCancel
        End Get
    End Property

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

    Private clsVariable As ClassGlobalVariable
    Private Const FORM_WIDTH As Integer = 595
    Private Const FORM_HEIGHT As Integer = 400
    Public Sub New(ByVal clsGlobalVariable As ClassGlobalVariable, _
                   ByVal transDetail As Data_TransactionDetail)

        InitializeComponent()

        BackColor = Color.Lavender

        clsVariable = clsGlobalVariable

        Size = AdjustSizeByScreenResolution(New Size(FORM_WIDTH, FORM_HEIGHT))
        AdjustControlByScreenResolution(Me)

        _transDetail = transDetail

        ' Closing before any button is pressed still reports a cancel.
        _clickCancel = True

        Call SetTextInControl()

    End Sub
    Private Sub frmNumberOfSCD_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Reset again on each load, so the cancel default holds if the same instance is shown
        ' again.
        _clickCancel = True

        txtNumberCustomer.Text = CType(_transDetail.NoCustomer, String)
        nudNumberSCD.Value = 1
        nudNumberSCD.Minimum = 1
        ' The upper bound follows the customer count, e.g. 4 customers allows 1 to 4 senior
        ' citizens.
        nudNumberSCD.Maximum = CType(_transDetail.NoCustomer, Decimal)
        nudNumberSCD.Select()
    End Sub
    Private Sub SetTextInControl()

        lblNoOfCustomer.Text = POSLanguageFunction.GetLanguageText(69, 21, "Number of Customer")
        lblNoOfSCD.Text = POSLanguageFunction.GetLanguageText(69, 22, "Number of Senior Citizen")
        xcmdOk.Text = POSLanguageFunction.GetLanguageText(69, 17, "Ok")
        xcmdCancel.Text = POSLanguageFunction.GetLanguageText(69, 7, "Cancel")
        lblHeader.Text = POSLanguageFunction.GetLanguageText(69, 23, "Please Input Number Of Senior Citizen")

        Me.Text = POSLanguageFunction.GetLanguageText(69, 9, "SCD Detail")

    End Sub
    ''' <summary>
    ''' Repeats the spinner's range limits, shows a localized warning and returns focus to the
    ''' spinner on failure.
    ''' </summary>
    Private Function CheckValidDataForNumberOfSCDDetail() As Boolean
        If nudNumberSCD.Value > CType(_transDetail.NoCustomer, Decimal) Then
            Call MessageDialog(POSLanguageFunction.GetLanguageText(69, 24, "Number of senior citizen can not greater than number of customer."), POSLanguageFunction.GetLanguageText(16, 21, "Invalid Data"), MessageBoxIcon.Warning)
            nudNumberSCD.Select()
            Return False
        End If
        If nudNumberSCD.Value <= 0 Then
            Call MessageDialog(POSLanguageFunction.GetLanguageText(69, 25, "Number of senior citizen must be greater than 0."), POSLanguageFunction.GetLanguageText(16, 21, "Invalid Data"), MessageBoxIcon.Warning)
            nudNumberSCD.Select()
            Return False
        End If

        Return True
    End Function

    Private Sub xcmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdOk.Click
        If Not CheckValidDataForNumberOfSCDDetail() Then Exit Sub

        ' Stored only after validation passes, so the value lies between 1 and the customer count.
        _noSCDDetail = Convert.ToInt32(nudNumberSCD.Value)

        _clickCancel = False

        Me.Close()
    End Sub

    Private Sub xcmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdCancel.Click
        _clickCancel = True
        Me.Close()
    End Sub

End Class
