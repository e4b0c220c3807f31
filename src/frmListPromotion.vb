''' <summary>
''' Shows the current promotions in a read-only list. The constructor sizes the form for the screen
''' and sets its captions. The Load event fetches promotion info through
''' CalculateDiscountModule.ListPromotionInfo and adds one row per promotion. The Close button shuts
''' the form.
''' </summary>
Friend Class frmListPromotion
    Private clsVariable As ClassGlobalVariable
    Private Const FORM_WIDTH As Integer = 896
    Private Const FORM_HEIGHT As Integer = 570
    'List สำหรับหาส่วนลดรายการ item
    Private promoInfoList As List(Of POSTypeClass.Data_PromotionInfo)

    Public Sub New(ByVal clsGlobalVariable As ClassGlobalVariable)
        InitializeComponent()
        Me.BackColor = Color.Lavender
        ' The 896 by 570 design size goes through the resolution helper before it is applied.
        Me.Size = clsAdjustFormAndControl.AdjustForm.AdjustSizeByScreenResolution(New Size(FORM_WIDTH, FORM_HEIGHT))
        clsAdjustFormAndControl.AdjustForm.AdjustControlByScreenResolution(Me)
        clsAdjustFormAndControl.AdjustForm.AdjustControlByScreenResolution(Me.pnlHeader)
        clsVariable = clsGlobalVariable
        SetTextInControl()
    End Sub

    Private Sub SetTextInControl()
        ' Each caption is looked up by a pair of numbers, with a literal text passed alongside.
        lblHeader.Text = FrontUtil.POSLanguageFunction.GetLanguageText(14, 12, "แสดงโปรโมชั่นปัจจุบัน")
        chdPromotionName.Text = FrontUtil.POSLanguageFunction.GetLanguageText(14, 13, "ชื่อโปรโมชั่น")
        chdPromotionDescription.Text = FrontUtil.POSLanguageFunction.GetLanguageText(14, 14, "คำอธิบาย")
        cmdCancel.Text = FrontUtil.POSLanguageFunction.GetLanguageText(14, 15, "Close")
        Me.Text = FrontUtil.POSLanguageFunction.GetLanguageText(14, 16, "แสดงโปรโมชั่นปัจจุบัน")
    End Sub

    Private Sub LoadCurrentPromotion()

        ' The result replaces any list held from an earlier load.
        promoInfoList = CalculateDiscountModule.ListPromotionInfo(clsVariable, 0, 0)

        ' Clearing first means a repeated load does not duplicate rows.
        lvwPromotionDetail.Items.Clear()

        For Each promoInfo As POSTypeClass.Data_PromotionInfo In promoInfoList
            InsertPromotionIntoListview(promoInfo.szPromotionName, promoInfo.szDescription)
        Next

    End Sub

    Private Sub InsertPromotionIntoListview(ByVal promoName As String, ByVal promoDescription As String)
        Dim newLVI As New ListViewItem
        ' The item's own text stays empty, so the name and description fill the second and third
        ' columns.
        newLVI.SubItems.Add(promoName)
        newLVI.SubItems.Add(promoDescription)

        lvwPromotionDetail.Items.Add(newLVI)
    End Sub

    Private Sub frmListPromotion_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoadCurrentPromotion()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
End Class
