Partial Class frmManageDiscount
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmManageDiscount))
        Me.lblTotal = New System.Windows.Forms.Label
        Me.lvwDisplayOrderDetail = New System.Windows.Forms.ListView
        Me.chdOrder = New System.Windows.Forms.ColumnHeader
        Me.chdProductName = New System.Windows.Forms.ColumnHeader
        Me.chdProductAmount = New System.Windows.Forms.ColumnHeader
        Me.chdTotalPrice = New System.Windows.Forms.ColumnHeader
        Me.chdPriceDiscount = New System.Windows.Forms.ColumnHeader
        Me.chdMemberDiscount = New System.Windows.Forms.ColumnHeader
        Me.chdStaffDiscount = New System.Windows.Forms.ColumnHeader
        Me.chdCouponDiscount = New System.Windows.Forms.ColumnHeader
        Me.chdOtherDiscount = New System.Windows.Forms.ColumnHeader
        Me.chdSalePrice = New System.Windows.Forms.ColumnHeader
        Me.pnlHeader = New ExtendedDotNET.Controls.Panels.Panel
        Me.xcmdListPromotion = New MyXPButton.MyXPButton
        Me.cmdCancel = New MyXPButton.MyXPButton
        Me.picHeader = New System.Windows.Forms.PictureBox
        Me.lblHeader = New System.Windows.Forms.Label
        Me.lblSalePrice = New System.Windows.Forms.Label
        Me.pnlDiscountButton = New System.Windows.Forms.Panel
        Me.cmdPromotionPackageDiscount = New MyXPButton.MyXPButton
        Me.cmdMemberDiscount = New MyXPButton.MyXPButton
        Me.cmdStaffDiscount = New MyXPButton.MyXPButton
        Me.cmdVoucherDiscount = New MyXPButton.MyXPButton
        Me.cmdNextDiscountType = New MyXPButton.MyXPButton
        Me.cmdPreviousDiscountType = New MyXPButton.MyXPButton
        Me.cmdCouponVoucherDiscount = New MyXPButton.MyXPButton
        Me.cmdEVoucherDiscount = New MyXPButton.MyXPButton
        Me.cmdOtherDiscount = New MyXPButton.MyXPButton
        Me.cmdRedeemCouponVoucherDiscount = New MyXPButton.MyXPButton
        Me.cmdCouponDiscount = New MyXPButton.MyXPButton
        Me.chkCalculateServiceCharge = New System.Windows.Forms.CheckBox
        Me.chkSkipPriceDiscount = New System.Windows.Forms.CheckBox
        Me.chkSkipMemberDiscount = New System.Windows.Forms.CheckBox
        Me.pnlHeader.SuspendLayout()
        CType(Me.picHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlDiscountButton.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblTotal
        '
        Me.lblTotal.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblTotal.ForeColor = System.Drawing.Color.Navy
        Me.lblTotal.Location = New System.Drawing.Point(611, 564)
        Me.lblTotal.Name = "lblTotal"
        Me.lblTotal.Size = New System.Drawing.Size(179, 24)
        Me.lblTotal.TabIndex = 3
        Me.lblTotal.Text = "ราคารวมทั้งหมด"
        '
        'lvwDisplayOrderDetail
        '
        Me.lvwDisplayOrderDetail.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chdOrder, Me.chdProductName, Me.chdProductAmount, Me.chdTotalPrice, Me.chdPriceDiscount, Me.chdMemberDiscount, Me.chdStaffDiscount, Me.chdCouponDiscount, Me.chdOtherDiscount, Me.chdSalePrice})
        Me.lvwDisplayOrderDetail.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lvwDisplayOrderDetail.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lvwDisplayOrderDetail.FullRowSelect = True
        Me.lvwDisplayOrderDetail.GridLines = True
        Me.lvwDisplayOrderDetail.Location = New System.Drawing.Point(9, 142)
        Me.lvwDisplayOrderDetail.MultiSelect = False
        Me.lvwDisplayOrderDetail.Name = "lvwDisplayOrderDetail"
        Me.lvwDisplayOrderDetail.Size = New System.Drawing.Size(991, 419)
        Me.lvwDisplayOrderDetail.TabIndex = 2
        Me.lvwDisplayOrderDetail.UseCompatibleStateImageBehavior = False
        Me.lvwDisplayOrderDetail.View = System.Windows.Forms.View.Details
        '
        'chdOrder
        '
        Me.chdOrder.Text = ""
        Me.chdOrder.Width = 10
        '
        'chdProductName
        '
        Me.chdProductName.Text = "          รายการ"
        Me.chdProductName.Width = 260
        '
        'chdProductAmount
        '
        Me.chdProductAmount.Text = "  จำนวน"
        Me.chdProductAmount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chdTotalPrice
        '
        Me.chdTotalPrice.Text = "ราคารวม       "
        Me.chdTotalPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.chdTotalPrice.Width = 90
        '
        'chdPriceDiscount
        '
        Me.chdPriceDiscount.Text = "ส่วนลดราคา"
        Me.chdPriceDiscount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.chdPriceDiscount.Width = 90
        '
        'chdMemberDiscount
        '
        Me.chdMemberDiscount.Text = "สมาชิก"
        Me.chdMemberDiscount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.chdMemberDiscount.Width = 90
        '
        'chdStaffDiscount
        '
        Me.chdStaffDiscount.Text = "พนักงาน"
        Me.chdStaffDiscount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.chdStaffDiscount.Width = 90
        '
        'chdCouponDiscount
        '
        Me.chdCouponDiscount.Text = "คูปอง"
        Me.chdCouponDiscount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.chdCouponDiscount.Width = 90
        '
        'chdOtherDiscount
        '
        Me.chdOtherDiscount.Text = "ส่วนลดอื่น ๆ"
        Me.chdOtherDiscount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.chdOtherDiscount.Width = 90
        '
        'chdSalePrice
        '
        Me.chdSalePrice.Text = "ราคาขายจริง  "
        Me.chdSalePrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.chdSalePrice.Width = 90
        '
        'pnlHeader
        '
        Me.pnlHeader.Border = True
        Me.pnlHeader.BorderColor = System.Drawing.Color.Gray
        Me.pnlHeader.BorderWidth = 1
        Me.pnlHeader.Caption = False
        Me.pnlHeader.CaptionBeginColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(225, Byte), Integer), CType(CType(155, Byte), Integer))
        Me.pnlHeader.CaptionEndColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.pnlHeader.CaptionGradientDirection = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
        Me.pnlHeader.CaptionHeight = 24
        Me.pnlHeader.CaptionText = "Panel"
        Me.pnlHeader.CaptionTextAlignment = System.Drawing.StringAlignment.Near
        Me.pnlHeader.CaptionTextColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.pnlHeader.Controls.Add(Me.xcmdListPromotion)
        Me.pnlHeader.Controls.Add(Me.cmdCancel)
        Me.pnlHeader.Controls.Add(Me.picHeader)
        Me.pnlHeader.Controls.Add(Me.lblHeader)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Font = New System.Drawing.Font("Arial", 14.0!)
        Me.pnlHeader.GradientDirection = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
        Me.pnlHeader.GradientEnd = System.Drawing.Color.FromArgb(CType(CType(175, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlHeader.GradientStart = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlHeader.IconVisible = False
        Me.pnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.PanelIcon = Nothing
        Me.pnlHeader.Size = New System.Drawing.Size(1012, 67)
        Me.pnlHeader.Style = ExtendedDotNET.Controls.BorderStyle.Office2003
        Me.pnlHeader.TabIndex = 0
        Me.pnlHeader.TextAntialias = True
        '
        'xcmdListPromotion
        '
        Me.xcmdListPromotion.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdListPromotion.BackColor = System.Drawing.Color.Transparent
        Me.xcmdListPromotion.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdListPromotion.BtnStyle = MyXPButton.emunType.XPStyle.FlatColor
        Me.xcmdListPromotion.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdListPromotion.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdListPromotion.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdListPromotion.ForeColor = System.Drawing.Color.Navy
        Me.xcmdListPromotion.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdListPromotion.Location = New System.Drawing.Point(705, 9)
        Me.xcmdListPromotion.Name = "xcmdListPromotion"
        Me.xcmdListPromotion.Size = New System.Drawing.Size(166, 43)
        Me.xcmdListPromotion.TabIndex = 52
        Me.xcmdListPromotion.Text = "โปรโมชั่นปัจจุบัน"
        Me.xcmdListPromotion.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdCancel.BackColor = System.Drawing.Color.Transparent
        Me.cmdCancel.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdCancel.BtnStyle = MyXPButton.emunType.XPStyle.FlatBlue
        Me.cmdCancel.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdCancel.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.Color.Maroon
        Me.cmdCancel.Location = New System.Drawing.Point(890, 9)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 43)
        Me.cmdCancel.TabIndex = 0
        Me.cmdCancel.Text = "Close"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'picHeader
        '
        Me.picHeader.BackColor = System.Drawing.Color.Transparent
        Me.picHeader.Image = CType(resources.GetObject("picHeader.Image"), System.Drawing.Image)
        Me.picHeader.Location = New System.Drawing.Point(14, 12)
        Me.picHeader.Name = "picHeader"
        Me.picHeader.Size = New System.Drawing.Size(51, 50)
        Me.picHeader.TabIndex = 51
        Me.picHeader.TabStop = False
        '
        'lblHeader
        '
        Me.lblHeader.AutoSize = True
        Me.lblHeader.BackColor = System.Drawing.Color.Transparent
        Me.lblHeader.Font = New System.Drawing.Font("Browallia New", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblHeader.ForeColor = System.Drawing.Color.Navy
        Me.lblHeader.Location = New System.Drawing.Point(71, 14)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(185, 38)
        Me.lblHeader.TabIndex = 3
        Me.lblHeader.Text = "แสดงส่วนลดสินค้า"
        '
        'lblSalePrice
        '
        Me.lblSalePrice.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblSalePrice.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSalePrice.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblSalePrice.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblSalePrice.Location = New System.Drawing.Point(796, 566)
        Me.lblSalePrice.Name = "lblSalePrice"
        Me.lblSalePrice.Size = New System.Drawing.Size(173, 30)
        Me.lblSalePrice.TabIndex = 4
        Me.lblSalePrice.Text = "0.00"
        Me.lblSalePrice.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlDiscountButton
        '
        Me.pnlDiscountButton.BackColor = System.Drawing.Color.LightSteelBlue
        Me.pnlDiscountButton.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlDiscountButton.Controls.Add(Me.cmdPromotionPackageDiscount)
        Me.pnlDiscountButton.Controls.Add(Me.cmdMemberDiscount)
        Me.pnlDiscountButton.Controls.Add(Me.cmdStaffDiscount)
        Me.pnlDiscountButton.Controls.Add(Me.cmdVoucherDiscount)
        Me.pnlDiscountButton.Controls.Add(Me.cmdNextDiscountType)
        Me.pnlDiscountButton.Controls.Add(Me.cmdPreviousDiscountType)
        Me.pnlDiscountButton.Controls.Add(Me.cmdEVoucherDiscount)
        Me.pnlDiscountButton.Controls.Add(Me.cmdOtherDiscount)
        Me.pnlDiscountButton.Controls.Add(Me.cmdRedeemCouponVoucherDiscount)
        Me.pnlDiscountButton.Controls.Add(Me.cmdCouponDiscount)
        Me.pnlDiscountButton.Controls.Add(Me.cmdCouponVoucherDiscount)
        Me.pnlDiscountButton.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDiscountButton.Location = New System.Drawing.Point(0, 67)
        Me.pnlDiscountButton.Name = "pnlDiscountButton"
        Me.pnlDiscountButton.Size = New System.Drawing.Size(1012, 69)
        Me.pnlDiscountButton.TabIndex = 1
        '
        'cmdPromotionPackageDiscount
        '
        Me.cmdPromotionPackageDiscount.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdPromotionPackageDiscount.BackColor = System.Drawing.Color.Transparent
        Me.cmdPromotionPackageDiscount.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdPromotionPackageDiscount.BtnStyle = MyXPButton.emunType.XPStyle.FlatColor
        Me.cmdPromotionPackageDiscount.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdPromotionPackageDiscount.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.cmdPromotionPackageDiscount.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPromotionPackageDiscount.ForeColor = System.Drawing.Color.Navy
        Me.cmdPromotionPackageDiscount.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdPromotionPackageDiscount.Location = New System.Drawing.Point(725, 0)
        Me.cmdPromotionPackageDiscount.Name = "cmdPromotionPackageDiscount"
        Me.cmdPromotionPackageDiscount.Size = New System.Drawing.Size(144, 65)
        Me.cmdPromotionPackageDiscount.TabIndex = 10
        Me.cmdPromotionPackageDiscount.Text = "Promotion Package"
        Me.cmdPromotionPackageDiscount.UseVisualStyleBackColor = False
        '
        'cmdMemberDiscount
        '
        Me.cmdMemberDiscount.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdMemberDiscount.BackColor = System.Drawing.Color.Transparent
        Me.cmdMemberDiscount.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdMemberDiscount.BtnStyle = MyXPButton.emunType.XPStyle.FlatColor
        Me.cmdMemberDiscount.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdMemberDiscount.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.cmdMemberDiscount.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdMemberDiscount.ForeColor = System.Drawing.Color.Navy
        Me.cmdMemberDiscount.Image = CType(resources.GetObject("cmdMemberDiscount.Image"), System.Drawing.Image)
        Me.cmdMemberDiscount.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdMemberDiscount.Location = New System.Drawing.Point(217, 0)
        Me.cmdMemberDiscount.Name = "cmdMemberDiscount"
        Me.cmdMemberDiscount.Size = New System.Drawing.Size(144, 65)
        Me.cmdMemberDiscount.TabIndex = 2
        Me.cmdMemberDiscount.Text = "ส่วนลดสมาชิก"
        Me.cmdMemberDiscount.UseVisualStyleBackColor = False
        '
        'cmdStaffDiscount
        '
        Me.cmdStaffDiscount.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdStaffDiscount.BackColor = System.Drawing.Color.Transparent
        Me.cmdStaffDiscount.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdStaffDiscount.BtnStyle = MyXPButton.emunType.XPStyle.FlatColor
        Me.cmdStaffDiscount.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdStaffDiscount.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.cmdStaffDiscount.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdStaffDiscount.ForeColor = System.Drawing.Color.Navy
        Me.cmdStaffDiscount.Image = CType(resources.GetObject("cmdStaffDiscount.Image"), System.Drawing.Image)
        Me.cmdStaffDiscount.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdStaffDiscount.Location = New System.Drawing.Point(359, 0)
        Me.cmdStaffDiscount.Name = "cmdStaffDiscount"
        Me.cmdStaffDiscount.Size = New System.Drawing.Size(144, 65)
        Me.cmdStaffDiscount.TabIndex = 3
        Me.cmdStaffDiscount.Text = "ส่วนลดพนักงาน"
        Me.cmdStaffDiscount.UseVisualStyleBackColor = False
        '
        'cmdVoucherDiscount
        '
        Me.cmdVoucherDiscount.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdVoucherDiscount.BackColor = System.Drawing.Color.Transparent
        Me.cmdVoucherDiscount.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdVoucherDiscount.BtnStyle = MyXPButton.emunType.XPStyle.FlatColor
        Me.cmdVoucherDiscount.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdVoucherDiscount.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.cmdVoucherDiscount.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdVoucherDiscount.ForeColor = System.Drawing.Color.Navy
        Me.cmdVoucherDiscount.Image = CType(resources.GetObject("cmdVoucherDiscount.Image"), System.Drawing.Image)
        Me.cmdVoucherDiscount.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdVoucherDiscount.Location = New System.Drawing.Point(74, 0)
        Me.cmdVoucherDiscount.Name = "cmdVoucherDiscount"
        Me.cmdVoucherDiscount.Size = New System.Drawing.Size(144, 65)
        Me.cmdVoucherDiscount.TabIndex = 1
        Me.cmdVoucherDiscount.Text = "ส่วนลดบัตรกำนัล"
        Me.cmdVoucherDiscount.UseVisualStyleBackColor = False
        '
        'cmdNextDiscountType
        '
        Me.cmdNextDiscountType.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdNextDiscountType.BackColor = System.Drawing.Color.Transparent
        Me.cmdNextDiscountType.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdNextDiscountType.BtnStyle = MyXPButton.emunType.XPStyle.FlatColor
        Me.cmdNextDiscountType.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdNextDiscountType.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.cmdNextDiscountType.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdNextDiscountType.ForeColor = System.Drawing.Color.Navy
        Me.cmdNextDiscountType.Image = CType(resources.GetObject("cmdNextDiscountType.Image"), System.Drawing.Image)
        Me.cmdNextDiscountType.Location = New System.Drawing.Point(935, 0)
        Me.cmdNextDiscountType.Name = "cmdNextDiscountType"
        Me.cmdNextDiscountType.Size = New System.Drawing.Size(73, 65)
        Me.cmdNextDiscountType.TabIndex = 6
        Me.cmdNextDiscountType.UseVisualStyleBackColor = False
        Me.cmdNextDiscountType.Visible = False
        '
        'cmdPreviousDiscountType
        '
        Me.cmdPreviousDiscountType.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdPreviousDiscountType.BackColor = System.Drawing.Color.Transparent
        Me.cmdPreviousDiscountType.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdPreviousDiscountType.BtnStyle = MyXPButton.emunType.XPStyle.FlatColor
        Me.cmdPreviousDiscountType.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdPreviousDiscountType.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.cmdPreviousDiscountType.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdPreviousDiscountType.ForeColor = System.Drawing.Color.Navy
        Me.cmdPreviousDiscountType.Image = CType(resources.GetObject("cmdPreviousDiscountType.Image"), System.Drawing.Image)
        Me.cmdPreviousDiscountType.Location = New System.Drawing.Point(0, 0)
        Me.cmdPreviousDiscountType.Name = "cmdPreviousDiscountType"
        Me.cmdPreviousDiscountType.Size = New System.Drawing.Size(73, 65)
        Me.cmdPreviousDiscountType.TabIndex = 0
        Me.cmdPreviousDiscountType.UseVisualStyleBackColor = False
        Me.cmdPreviousDiscountType.Visible = False
        '
        'cmdCouponVoucherDiscount
        '
        Me.cmdCouponVoucherDiscount.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdCouponVoucherDiscount.BackColor = System.Drawing.Color.Transparent
        Me.cmdCouponVoucherDiscount.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdCouponVoucherDiscount.BtnStyle = MyXPButton.emunType.XPStyle.FlatColor
        Me.cmdCouponVoucherDiscount.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdCouponVoucherDiscount.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.cmdCouponVoucherDiscount.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCouponVoucherDiscount.ForeColor = System.Drawing.Color.Navy
        Me.cmdCouponVoucherDiscount.Image = CType(resources.GetObject("cmdCouponVoucherDiscount.Image"), System.Drawing.Image)
        Me.cmdCouponVoucherDiscount.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdCouponVoucherDiscount.Location = New System.Drawing.Point(787, 0)
        Me.cmdCouponVoucherDiscount.Name = "cmdCouponVoucherDiscount"
        Me.cmdCouponVoucherDiscount.Size = New System.Drawing.Size(144, 65)
        Me.cmdCouponVoucherDiscount.TabIndex = 7
        Me.cmdCouponVoucherDiscount.Text = "ส่วนลดคูปอง"
        Me.cmdCouponVoucherDiscount.UseVisualStyleBackColor = False
        Me.cmdCouponVoucherDiscount.Visible = False
        '
        'cmdEVoucherDiscount
        '
        Me.cmdEVoucherDiscount.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdEVoucherDiscount.BackColor = System.Drawing.Color.Transparent
        Me.cmdEVoucherDiscount.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdEVoucherDiscount.BtnStyle = MyXPButton.emunType.XPStyle.FlatColor
        Me.cmdEVoucherDiscount.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdEVoucherDiscount.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.cmdEVoucherDiscount.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdEVoucherDiscount.ForeColor = System.Drawing.Color.Navy
        Me.cmdEVoucherDiscount.Image = CType(resources.GetObject("cmdEVoucherDiscount.Image"), System.Drawing.Image)
        Me.cmdEVoucherDiscount.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdEVoucherDiscount.Location = New System.Drawing.Point(644, 0)
        Me.cmdEVoucherDiscount.Name = "cmdEVoucherDiscount"
        Me.cmdEVoucherDiscount.Size = New System.Drawing.Size(144, 65)
        Me.cmdEVoucherDiscount.TabIndex = 9
        Me.cmdEVoucherDiscount.Text = "ส่วนลด e Voucher"
        Me.cmdEVoucherDiscount.UseVisualStyleBackColor = False
        Me.cmdEVoucherDiscount.Visible = False
        '
        'cmdOtherDiscount
        '
        Me.cmdOtherDiscount.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdOtherDiscount.BackColor = System.Drawing.Color.Transparent
        Me.cmdOtherDiscount.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdOtherDiscount.BtnStyle = MyXPButton.emunType.XPStyle.FlatColor
        Me.cmdOtherDiscount.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdOtherDiscount.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.cmdOtherDiscount.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOtherDiscount.ForeColor = System.Drawing.Color.Navy
        Me.cmdOtherDiscount.Image = CType(resources.GetObject("cmdOtherDiscount.Image"), System.Drawing.Image)
        Me.cmdOtherDiscount.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdOtherDiscount.Location = New System.Drawing.Point(644, 0)
        Me.cmdOtherDiscount.Name = "cmdOtherDiscount"
        Me.cmdOtherDiscount.Size = New System.Drawing.Size(144, 65)
        Me.cmdOtherDiscount.TabIndex = 5
        Me.cmdOtherDiscount.Text = "ส่วนลดพิเศษ"
        Me.cmdOtherDiscount.UseVisualStyleBackColor = False
        '
        'cmdRedeemCouponVoucherDiscount
        '
        Me.cmdRedeemCouponVoucherDiscount.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdRedeemCouponVoucherDiscount.BackColor = System.Drawing.Color.Transparent
        Me.cmdRedeemCouponVoucherDiscount.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdRedeemCouponVoucherDiscount.BtnStyle = MyXPButton.emunType.XPStyle.FlatColor
        Me.cmdRedeemCouponVoucherDiscount.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdRedeemCouponVoucherDiscount.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.cmdRedeemCouponVoucherDiscount.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdRedeemCouponVoucherDiscount.ForeColor = System.Drawing.Color.Navy
        Me.cmdRedeemCouponVoucherDiscount.Image = CType(resources.GetObject("cmdRedeemCouponVoucherDiscount.Image"), System.Drawing.Image)
        Me.cmdRedeemCouponVoucherDiscount.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdRedeemCouponVoucherDiscount.Location = New System.Drawing.Point(503, 0)
        Me.cmdRedeemCouponVoucherDiscount.Name = "cmdRedeemCouponVoucherDiscount"
        Me.cmdRedeemCouponVoucherDiscount.Size = New System.Drawing.Size(144, 65)
        Me.cmdRedeemCouponVoucherDiscount.TabIndex = 8
        Me.cmdRedeemCouponVoucherDiscount.Text = "Redeem Coupon"
        Me.cmdRedeemCouponVoucherDiscount.UseVisualStyleBackColor = False
        Me.cmdRedeemCouponVoucherDiscount.Visible = False
        '
        'cmdCouponDiscount
        '
        Me.cmdCouponDiscount.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdCouponDiscount.BackColor = System.Drawing.Color.Transparent
        Me.cmdCouponDiscount.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdCouponDiscount.BtnStyle = MyXPButton.emunType.XPStyle.FlatColor
        Me.cmdCouponDiscount.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdCouponDiscount.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.cmdCouponDiscount.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCouponDiscount.ForeColor = System.Drawing.Color.Navy
        Me.cmdCouponDiscount.Image = CType(resources.GetObject("cmdCouponDiscount.Image"), System.Drawing.Image)
        Me.cmdCouponDiscount.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdCouponDiscount.Location = New System.Drawing.Point(503, 0)
        Me.cmdCouponDiscount.Name = "cmdCouponDiscount"
        Me.cmdCouponDiscount.Size = New System.Drawing.Size(144, 65)
        Me.cmdCouponDiscount.TabIndex = 4
        Me.cmdCouponDiscount.Text = "ส่วนลดคูปอง"
        Me.cmdCouponDiscount.UseVisualStyleBackColor = False
        '
        'chkCalculateServiceCharge
        '
        Me.chkCalculateServiceCharge.AutoSize = True
        Me.chkCalculateServiceCharge.BackColor = System.Drawing.Color.Transparent
        Me.chkCalculateServiceCharge.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCalculateServiceCharge.ForeColor = System.Drawing.Color.Navy
        Me.chkCalculateServiceCharge.Location = New System.Drawing.Point(188, 569)
        Me.chkCalculateServiceCharge.Name = "chkCalculateServiceCharge"
        Me.chkCalculateServiceCharge.Size = New System.Drawing.Size(147, 20)
        Me.chkCalculateServiceCharge.TabIndex = 63
        Me.chkCalculateServiceCharge.Text = "คิด Service Charge"
        Me.chkCalculateServiceCharge.UseVisualStyleBackColor = False
        '
        'chkSkipPriceDiscount
        '
        Me.chkSkipPriceDiscount.AutoSize = True
        Me.chkSkipPriceDiscount.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.chkSkipPriceDiscount.ForeColor = System.Drawing.Color.Navy
        Me.chkSkipPriceDiscount.Location = New System.Drawing.Point(373, 567)
        Me.chkSkipPriceDiscount.Name = "chkSkipPriceDiscount"
        Me.chkSkipPriceDiscount.Size = New System.Drawing.Size(132, 20)
        Me.chkSkipPriceDiscount.TabIndex = 62
        Me.chkSkipPriceDiscount.Text = "ไม่คิดส่วนลดราคา"
        Me.chkSkipPriceDiscount.UseVisualStyleBackColor = True
        '
        'chkSkipMemberDiscount
        '
        Me.chkSkipMemberDiscount.AutoSize = True
        Me.chkSkipMemberDiscount.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.chkSkipMemberDiscount.ForeColor = System.Drawing.Color.Navy
        Me.chkSkipMemberDiscount.Location = New System.Drawing.Point(14, 568)
        Me.chkSkipMemberDiscount.Name = "chkSkipMemberDiscount"
        Me.chkSkipMemberDiscount.Size = New System.Drawing.Size(145, 20)
        Me.chkSkipMemberDiscount.TabIndex = 61
        Me.chkSkipMemberDiscount.Text = "ไม่คิดส่วนลดสมาชิก"
        Me.chkSkipMemberDiscount.UseVisualStyleBackColor = True
        '
        'frmManageDiscount
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(1012, 605)
        Me.Controls.Add(Me.chkCalculateServiceCharge)
        Me.Controls.Add(Me.chkSkipPriceDiscount)
        Me.Controls.Add(Me.chkSkipMemberDiscount)
        Me.Controls.Add(Me.pnlDiscountButton)
        Me.Controls.Add(Me.lblSalePrice)
        Me.Controls.Add(Me.pnlHeader)
        Me.Controls.Add(Me.lvwDisplayOrderDetail)
        Me.Controls.Add(Me.lblTotal)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmManageDiscount"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "แสดงส่วนลดสินค้า"
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        CType(Me.picHeader, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlDiscountButton.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lvwDisplayOrderDetail As System.Windows.Forms.ListView
    Friend WithEvents chdOrder As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdProductName As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdProductAmount As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdTotalPrice As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdSalePrice As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblTotal As System.Windows.Forms.Label
    Friend WithEvents chdCouponDiscount As System.Windows.Forms.ColumnHeader
    Friend WithEvents pnlDiscountButton As System.Windows.Forms.Panel
    Friend WithEvents cmdOtherDiscount As MyXPButton.MyXPButton
    Friend WithEvents cmdStaffDiscount As MyXPButton.MyXPButton
    Friend WithEvents cmdVoucherDiscount As MyXPButton.MyXPButton
    Friend WithEvents cmdNextDiscountType As MyXPButton.MyXPButton
    Friend WithEvents cmdMemberDiscount As MyXPButton.MyXPButton
    Friend WithEvents cmdCouponDiscount As MyXPButton.MyXPButton
    Friend WithEvents cmdPreviousDiscountType As MyXPButton.MyXPButton
    Friend WithEvents chdMemberDiscount As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdStaffDiscount As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdOtherDiscount As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdPriceDiscount As System.Windows.Forms.ColumnHeader
    Friend WithEvents pnlHeader As ExtendedDotNET.Controls.Panels.Panel
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents picHeader As System.Windows.Forms.PictureBox
    Friend WithEvents cmdCancel As MyXPButton.MyXPButton
    Friend WithEvents lblSalePrice As System.Windows.Forms.Label
    Friend WithEvents xcmdListPromotion As MyXPButton.MyXPButton
    Friend WithEvents chkCalculateServiceCharge As System.Windows.Forms.CheckBox
    Friend WithEvents chkSkipPriceDiscount As System.Windows.Forms.CheckBox
    Friend WithEvents chkSkipMemberDiscount As System.Windows.Forms.CheckBox
    Friend WithEvents cmdCouponVoucherDiscount As MyXPButton.MyXPButton
    Friend WithEvents cmdRedeemCouponVoucherDiscount As MyXPButton.MyXPButton
    Friend WithEvents cmdEVoucherDiscount As MyXPButton.MyXPButton
    Friend WithEvents cmdPromotionPackageDiscount As MyXPButton.MyXPButton
End Class
