' Dialog that asks the user how to edit an item: the caller shows it, then reads SelectEditOption
' after it closes to get EditAmount, EditDetail or Cancel. Each button stores its option and
' closes the form, and Load presets Cancel, so closing it any other way reports Cancel. The
' constructor sets the control texts, then scales the form to the screen resolution.
Imports FrontUtil
Imports clsAdjustFormAndControl
Imports System.Windows.Forms
Friend Class frmEditFlexibleProductOption

    ''' <summary>
    ''' Before Load runs this holds the enum default, EditAmount (value 0), not Cancel.
    ''' </summary>
    Private _selectEditOption As EditFlexible_Option
    Public ReadOnly Property SelectEditOption() As EditFlexible_Option
        Get
            Return _selectEditOption
        End Get
    End Property

    Private Const FORM_WIDTH As Integer = 411
    Private Const FORM_HEIGHT As Integer = 294

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SetTextInControl()

        Dim frmSize As New Size(FORM_WIDTH, FORM_HEIGHT)
        Me.Size = AdjustForm.AdjustSizeByScreenResolution(frmSize)
        AdjustForm.AdjustControlByScreenResolution(Me)


    End Sub

    Enum EditFlexible_Option
        EditAmount
        EditDetail
        Cancel
    End Enum

    Private Sub xcmdEditAmount_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdEditAmount.Click
        _selectEditOption = EditFlexible_Option.EditAmount
        ' The option is stored before Close so it is already set when the caller reads
        ' SelectEditOption.
        Me.Close()
    End Sub

    Private Sub xcmdEditDetail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles xcmdEditDetail.Click
        _selectEditOption = EditFlexible_Option.EditDetail
        Me.Close()
    End Sub

    Private Sub xcmdCancel_ButtonClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles xcmdCancel.Click
        _selectEditOption = EditFlexible_Option.Cancel
        Me.Close()
    End Sub

    Private Sub frmEditFlexibleProductOption_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Closing through the title bar or Alt+F4 leaves this value, so it reports Cancel rather
        ' than EditAmount.
        _selectEditOption = EditFlexible_Option.Cancel
    End Sub

#Region "Language"
    ''' <summary>
    ''' This runs from the constructor after InitializeComponent, because the labels and buttons
    ''' must exist before their Text is set.
    ''' </summary>
    Private Sub SetTextInControl()

        lblHeader.Text = POSLanguageFunction.GetLanguageText(6, 13, "กรุณาเลือกสิ่งที่ต้องการแก้ไขเกี่ยวกับรายการนี้")
        xcmdEditAmount.Text = POSLanguageFunction.GetLanguageText(6, 14, "แก้ไขจำนวนสินค้า")
        xcmdEditDetail.Text = POSLanguageFunction.GetLanguageText(6, 15, "แก้ไขรายละเอียด")
        xcmdCancel.Text = POSLanguageFunction.GetLanguageText(6, 16, "ยกเลิก")

        Me.Text = POSLanguageFunction.GetLanguageText(6, 17, "เลือกสิ่งที่ต้องการแก้ไข")

    End Sub
#End Region

End Class
