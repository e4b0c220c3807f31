Partial Class frmMemberStaffDiscount
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMemberStaffDiscount))
        Me.grbOrderDetail = New System.Windows.Forms.GroupBox
        Me.lblSalePrice = New System.Windows.Forms.Label
        Me.lblTotal = New System.Windows.Forms.Label
        Me.lvwDisplayOrderDetail = New System.Windows.Forms.ListView
        Me.chdOrder = New System.Windows.Forms.ColumnHeader
        Me.chdProductName = New System.Windows.Forms.ColumnHeader
        Me.chdProductAmount = New System.Windows.Forms.ColumnHeader
        Me.chdTotalPrice = New System.Windows.Forms.ColumnHeader
        Me.chdDiscountPrice = New System.Windows.Forms.ColumnHeader
        Me.chdMSDiscountPrice = New System.Windows.Forms.ColumnHeader
        Me.chdSalePrice = New System.Windows.Forms.ColumnHeader
        Me.pnlHeader = New ExtendedDotNET.Controls.Panels.Panel
        Me.picHeader = New System.Windows.Forms.PictureBox
        Me.cmdCancel = New MyXPButton.MyXPButton
        Me.lblHeader = New System.Windows.Forms.Label
        Me.cmdClearDiscount = New MyXPButton.MyXPButton
        Me.cmdSubmitDiscount = New MyXPButton.MyXPButton
        Me.pnlKeyPad = New System.Windows.Forms.Panel
        Me.cmdKeyPadSeven = New MyXPButton.MyXPButton
        Me.cmdKeyPadClear = New MyXPButton.MyXPButton
        Me.cmdKeyPadSix = New MyXPButton.MyXPButton
        Me.cmdKeyPadBack = New MyXPButton.MyXPButton
        Me.cmdKeyPadEight = New MyXPButton.MyXPButton
        Me.cmdKeyPadZero = New MyXPButton.MyXPButton
        Me.cmdKeyPadOne = New MyXPButton.MyXPButton
        Me.cmdKeyPadFive = New MyXPButton.MyXPButton
        Me.cmdKeyPadNine = New MyXPButton.MyXPButton
        Me.cmdKeyPadThree = New MyXPButton.MyXPButton
        Me.cmdKeyPadTwo = New MyXPButton.MyXPButton
        Me.cmdKeyPadFour = New MyXPButton.MyXPButton
        Me.txtMemberStaffGroup = New System.Windows.Forms.Label
        Me.txtMemberStaffName = New System.Windows.Forms.Label
        Me.cmdSearchMemberStaff = New MyXPButton.MyXPButton
        Me.lblMemberStaffGroup = New System.Windows.Forms.Label
        Me.lblMemberStaffName = New System.Windows.Forms.Label
        Me.lblMemberStaffCode = New System.Windows.Forms.Label
        Me.txtMemberStaffCode = New System.Windows.Forms.TextBox
        Me.xcmdSearchMemberByManual = New MyXPButton.MyXPButton
        Me.xcmdEditManualSelectPromotion = New MyXPButton.MyXPButton
        Me.xcmdUsePromotionPackage = New MyXPButton.MyXPButton
        Me.grbOrderDetail.SuspendLayout()
        Me.pnlHeader.SuspendLayout()
        CType(Me.picHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlKeyPad.SuspendLayout()
        Me.SuspendLayout()
        '
        'grbOrderDetail
        '
        Me.grbOrderDetail.Controls.Add(Me.lblSalePrice)
        Me.grbOrderDetail.Controls.Add(Me.lblTotal)
        Me.grbOrderDetail.Controls.Add(Me.lvwDisplayOrderDetail)
        Me.grbOrderDetail.Location = New System.Drawing.Point(12, 225)
        Me.grbOrderDetail.Name = "grbOrderDetail"
        Me.grbOrderDetail.Size = New System.Drawing.Size(931, 376)
        Me.grbOrderDetail.TabIndex = 4
        Me.grbOrderDetail.TabStop = False
        '
        'lblSalePrice
        '
        Me.lblSalePrice.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblSalePrice.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSalePrice.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblSalePrice.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblSalePrice.Location = New System.Drawing.Point(713, 339)
        Me.lblSalePrice.Name = "lblSalePrice"
        Me.lblSalePrice.Size = New System.Drawing.Size(173, 30)
        Me.lblSalePrice.TabIndex = 100
        Me.lblSalePrice.Text = "0.00"
        Me.lblSalePrice.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTotal
        '
        Me.lblTotal.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblTotal.ForeColor = System.Drawing.Color.Navy
        Me.lblTotal.Location = New System.Drawing.Point(529, 339)
        Me.lblTotal.Name = "lblTotal"
        Me.lblTotal.Size = New System.Drawing.Size(178, 24)
        Me.lblTotal.TabIndex = 1
        Me.lblTotal.Text = "ราคารวมทั้งหมด"
        '
        'lvwDisplayOrderDetail
        '
        Me.lvwDisplayOrderDetail.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chdOrder, Me.chdProductName, Me.chdProductAmount, Me.chdTotalPrice, Me.chdDiscountPrice, Me.chdMSDiscountPrice, Me.chdSalePrice})
        Me.lvwDisplayOrderDetail.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lvwDisplayOrderDetail.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lvwDisplayOrderDetail.FullRowSelect = True
        Me.lvwDisplayOrderDetail.GridLines = True
        Me.lvwDisplayOrderDetail.Location = New System.Drawing.Point(8, 20)
        Me.lvwDisplayOrderDetail.MultiSelect = False
        Me.lvwDisplayOrderDetail.Name = "lvwDisplayOrderDetail"
        Me.lvwDisplayOrderDetail.Size = New System.Drawing.Size(909, 316)
        Me.lvwDisplayOrderDetail.TabIndex = 0
        Me.lvwDisplayOrderDetail.UseCompatibleStateImageBehavior = False
        Me.lvwDisplayOrderDetail.View = System.Windows.Forms.View.Details
        '
        'chdOrder
        '
        Me.chdOrder.Text = ""
        Me.chdOrder.Width = 15
        '
        'chdProductName
        '
        Me.chdProductName.Text = "          รายการ"
        Me.chdProductName.Width = 325
        '
        'chdProductAmount
        '
        Me.chdProductAmount.Text = "  จำนวน"
        Me.chdProductAmount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.chdProductAmount.Width = 78
        '
        'chdTotalPrice
        '
        Me.chdTotalPrice.Text = "ราคารวม       "
        Me.chdTotalPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.chdTotalPrice.Width = 113
        '
        'chdDiscountPrice
        '
        Me.chdDiscountPrice.Text = "ส่วนลดอื่น"
        Me.chdDiscountPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.chdDiscountPrice.Width = 110
        '
        'chdMSDiscountPrice
        '
        Me.chdMSDiscountPrice.Text = "ส่วนลด"
        Me.chdMSDiscountPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.chdMSDiscountPrice.Width = 110
        '
        'chdSalePrice
        '
        Me.chdSalePrice.Text = "ราคาขายจริง  "
        Me.chdSalePrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.chdSalePrice.Width = 120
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
        Me.pnlHeader.Controls.Add(Me.picHeader)
        Me.pnlHeader.Controls.Add(Me.cmdCancel)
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
        Me.pnlHeader.Size = New System.Drawing.Size(954, 67)
        Me.pnlHeader.Style = ExtendedDotNET.Controls.BorderStyle.Office2003
        Me.pnlHeader.TabIndex = 0
        Me.pnlHeader.TextAntialias = True
        '
        'picHeader
        '
        Me.picHeader.BackColor = System.Drawing.Color.Transparent
        Me.picHeader.Image = CType(resources.GetObject("picHeader.Image"), System.Drawing.Image)
        Me.picHeader.Location = New System.Drawing.Point(14, 8)
        Me.picHeader.Name = "picHeader"
        Me.picHeader.Size = New System.Drawing.Size(51, 50)
        Me.picHeader.TabIndex = 50
        Me.picHeader.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdCancel.BackColor = System.Drawing.Color.Transparent
        Me.cmdCancel.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdCancel.BtnStyle = MyXPButton.emunType.XPStyle.Sunken
        Me.cmdCancel.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdCancel.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.Color.Maroon
        Me.cmdCancel.Location = New System.Drawing.Point(829, 12)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 43)
        Me.cmdCancel.TabIndex = 48
        Me.cmdCancel.Text = "Close"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'lblHeader
        '
        Me.lblHeader.AutoSize = True
        Me.lblHeader.BackColor = System.Drawing.Color.Transparent
        Me.lblHeader.Font = New System.Drawing.Font("Browallia New", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblHeader.ForeColor = System.Drawing.Color.Navy
        Me.lblHeader.Location = New System.Drawing.Point(71, 14)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(234, 38)
        Me.lblHeader.TabIndex = 3
        Me.lblHeader.Text = "ส่วนลดสมาชิก/ พนักงาน"
        '
        'cmdClearDiscount
        '
        Me.cmdClearDiscount.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdClearDiscount.BackColor = System.Drawing.Color.Transparent
        Me.cmdClearDiscount.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdClearDiscount.BtnStyle = MyXPButton.emunType.XPStyle.Flat
        Me.cmdClearDiscount.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdClearDiscount.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdClearDiscount.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClearDiscount.ForeColor = System.Drawing.Color.Navy
        Me.cmdClearDiscount.Image = CType(resources.GetObject("cmdClearDiscount.Image"), System.Drawing.Image)
        Me.cmdClearDiscount.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdClearDiscount.Location = New System.Drawing.Point(585, 156)
        Me.cmdClearDiscount.Name = "cmdClearDiscount"
        Me.cmdClearDiscount.Size = New System.Drawing.Size(175, 63)
        Me.cmdClearDiscount.TabIndex = 73
        Me.cmdClearDiscount.Text = "ล้างส่วนลดพนักงาน"
        Me.cmdClearDiscount.UseVisualStyleBackColor = False
        '
        'cmdSubmitDiscount
        '
        Me.cmdSubmitDiscount.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdSubmitDiscount.BackColor = System.Drawing.Color.Transparent
        Me.cmdSubmitDiscount.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdSubmitDiscount.BtnStyle = MyXPButton.emunType.XPStyle.Flat
        Me.cmdSubmitDiscount.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdSubmitDiscount.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdSubmitDiscount.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSubmitDiscount.ForeColor = System.Drawing.Color.Navy
        Me.cmdSubmitDiscount.Image = CType(resources.GetObject("cmdSubmitDiscount.Image"), System.Drawing.Image)
        Me.cmdSubmitDiscount.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdSubmitDiscount.Location = New System.Drawing.Point(585, 75)
        Me.cmdSubmitDiscount.Name = "cmdSubmitDiscount"
        Me.cmdSubmitDiscount.Size = New System.Drawing.Size(175, 63)
        Me.cmdSubmitDiscount.TabIndex = 74
        Me.cmdSubmitDiscount.Text = "คำนวณส่วนลดพนักงาน"
        Me.cmdSubmitDiscount.UseVisualStyleBackColor = False
        '
        'pnlKeyPad
        '
        Me.pnlKeyPad.Controls.Add(Me.cmdKeyPadSeven)
        Me.pnlKeyPad.Controls.Add(Me.cmdKeyPadClear)
        Me.pnlKeyPad.Controls.Add(Me.cmdKeyPadSix)
        Me.pnlKeyPad.Controls.Add(Me.cmdKeyPadBack)
        Me.pnlKeyPad.Controls.Add(Me.cmdKeyPadEight)
        Me.pnlKeyPad.Controls.Add(Me.cmdKeyPadZero)
        Me.pnlKeyPad.Controls.Add(Me.cmdKeyPadOne)
        Me.pnlKeyPad.Controls.Add(Me.cmdKeyPadFive)
        Me.pnlKeyPad.Controls.Add(Me.cmdKeyPadNine)
        Me.pnlKeyPad.Controls.Add(Me.cmdKeyPadThree)
        Me.pnlKeyPad.Controls.Add(Me.cmdKeyPadTwo)
        Me.pnlKeyPad.Controls.Add(Me.cmdKeyPadFour)
        Me.pnlKeyPad.Location = New System.Drawing.Point(371, 75)
        Me.pnlKeyPad.Name = "pnlKeyPad"
        Me.pnlKeyPad.Size = New System.Drawing.Size(199, 150)
        Me.pnlKeyPad.TabIndex = 72
        '
        'cmdKeyPadSeven
        '
        Me.cmdKeyPadSeven.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdKeyPadSeven.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdKeyPadSeven.BtnStyle = MyXPButton.emunType.XPStyle.Flat
        Me.cmdKeyPadSeven.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdKeyPadSeven.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdKeyPadSeven.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdKeyPadSeven.ForeColor = System.Drawing.Color.Black
        Me.cmdKeyPadSeven.Location = New System.Drawing.Point(3, 3)
        Me.cmdKeyPadSeven.Name = "cmdKeyPadSeven"
        Me.cmdKeyPadSeven.Size = New System.Drawing.Size(48, 48)
        Me.cmdKeyPadSeven.TabIndex = 6
        Me.cmdKeyPadSeven.Text = "7"
        Me.cmdKeyPadSeven.UseVisualStyleBackColor = True
        '
        'cmdKeyPadClear
        '
        Me.cmdKeyPadClear.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdKeyPadClear.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdKeyPadClear.BtnStyle = MyXPButton.emunType.XPStyle.Flat
        Me.cmdKeyPadClear.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdKeyPadClear.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdKeyPadClear.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdKeyPadClear.ForeColor = System.Drawing.Color.Black
        Me.cmdKeyPadClear.Location = New System.Drawing.Point(147, 3)
        Me.cmdKeyPadClear.Name = "cmdKeyPadClear"
        Me.cmdKeyPadClear.Size = New System.Drawing.Size(48, 48)
        Me.cmdKeyPadClear.TabIndex = 11
        Me.cmdKeyPadClear.Text = "C"
        Me.cmdKeyPadClear.UseVisualStyleBackColor = True
        '
        'cmdKeyPadSix
        '
        Me.cmdKeyPadSix.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdKeyPadSix.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdKeyPadSix.BtnStyle = MyXPButton.emunType.XPStyle.Flat
        Me.cmdKeyPadSix.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdKeyPadSix.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdKeyPadSix.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdKeyPadSix.ForeColor = System.Drawing.Color.Black
        Me.cmdKeyPadSix.Location = New System.Drawing.Point(99, 50)
        Me.cmdKeyPadSix.Name = "cmdKeyPadSix"
        Me.cmdKeyPadSix.Size = New System.Drawing.Size(48, 48)
        Me.cmdKeyPadSix.TabIndex = 5
        Me.cmdKeyPadSix.Text = "6"
        Me.cmdKeyPadSix.UseVisualStyleBackColor = True
        '
        'cmdKeyPadBack
        '
        Me.cmdKeyPadBack.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdKeyPadBack.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdKeyPadBack.BtnStyle = MyXPButton.emunType.XPStyle.Flat
        Me.cmdKeyPadBack.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdKeyPadBack.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdKeyPadBack.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdKeyPadBack.ForeColor = System.Drawing.Color.Black
        Me.cmdKeyPadBack.Location = New System.Drawing.Point(147, 50)
        Me.cmdKeyPadBack.Name = "cmdKeyPadBack"
        Me.cmdKeyPadBack.Size = New System.Drawing.Size(48, 48)
        Me.cmdKeyPadBack.TabIndex = 10
        Me.cmdKeyPadBack.Text = "<<"
        Me.cmdKeyPadBack.UseVisualStyleBackColor = True
        '
        'cmdKeyPadEight
        '
        Me.cmdKeyPadEight.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdKeyPadEight.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdKeyPadEight.BtnStyle = MyXPButton.emunType.XPStyle.Flat
        Me.cmdKeyPadEight.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdKeyPadEight.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdKeyPadEight.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdKeyPadEight.ForeColor = System.Drawing.Color.Black
        Me.cmdKeyPadEight.Location = New System.Drawing.Point(51, 3)
        Me.cmdKeyPadEight.Name = "cmdKeyPadEight"
        Me.cmdKeyPadEight.Size = New System.Drawing.Size(48, 48)
        Me.cmdKeyPadEight.TabIndex = 7
        Me.cmdKeyPadEight.Text = "8"
        Me.cmdKeyPadEight.UseVisualStyleBackColor = True
        '
        'cmdKeyPadZero
        '
        Me.cmdKeyPadZero.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdKeyPadZero.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdKeyPadZero.BtnStyle = MyXPButton.emunType.XPStyle.Flat
        Me.cmdKeyPadZero.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdKeyPadZero.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdKeyPadZero.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdKeyPadZero.ForeColor = System.Drawing.Color.Black
        Me.cmdKeyPadZero.Location = New System.Drawing.Point(147, 97)
        Me.cmdKeyPadZero.Name = "cmdKeyPadZero"
        Me.cmdKeyPadZero.Size = New System.Drawing.Size(48, 48)
        Me.cmdKeyPadZero.TabIndex = 9
        Me.cmdKeyPadZero.Text = "0"
        Me.cmdKeyPadZero.UseVisualStyleBackColor = True
        '
        'cmdKeyPadOne
        '
        Me.cmdKeyPadOne.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdKeyPadOne.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdKeyPadOne.BtnStyle = MyXPButton.emunType.XPStyle.Flat
        Me.cmdKeyPadOne.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdKeyPadOne.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdKeyPadOne.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdKeyPadOne.ForeColor = System.Drawing.Color.Black
        Me.cmdKeyPadOne.Location = New System.Drawing.Point(3, 97)
        Me.cmdKeyPadOne.Name = "cmdKeyPadOne"
        Me.cmdKeyPadOne.Size = New System.Drawing.Size(48, 48)
        Me.cmdKeyPadOne.TabIndex = 0
        Me.cmdKeyPadOne.Text = "1"
        Me.cmdKeyPadOne.UseVisualStyleBackColor = True
        '
        'cmdKeyPadFive
        '
        Me.cmdKeyPadFive.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdKeyPadFive.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdKeyPadFive.BtnStyle = MyXPButton.emunType.XPStyle.Flat
        Me.cmdKeyPadFive.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdKeyPadFive.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdKeyPadFive.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdKeyPadFive.ForeColor = System.Drawing.Color.Black
        Me.cmdKeyPadFive.Location = New System.Drawing.Point(51, 50)
        Me.cmdKeyPadFive.Name = "cmdKeyPadFive"
        Me.cmdKeyPadFive.Size = New System.Drawing.Size(48, 48)
        Me.cmdKeyPadFive.TabIndex = 4
        Me.cmdKeyPadFive.Text = "5"
        Me.cmdKeyPadFive.UseVisualStyleBackColor = True
        '
        'cmdKeyPadNine
        '
        Me.cmdKeyPadNine.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdKeyPadNine.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdKeyPadNine.BtnStyle = MyXPButton.emunType.XPStyle.Flat
        Me.cmdKeyPadNine.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdKeyPadNine.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdKeyPadNine.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdKeyPadNine.ForeColor = System.Drawing.Color.Black
        Me.cmdKeyPadNine.Location = New System.Drawing.Point(99, 3)
        Me.cmdKeyPadNine.Name = "cmdKeyPadNine"
        Me.cmdKeyPadNine.Size = New System.Drawing.Size(48, 48)
        Me.cmdKeyPadNine.TabIndex = 8
        Me.cmdKeyPadNine.Text = "9"
        Me.cmdKeyPadNine.UseVisualStyleBackColor = True
        '
        'cmdKeyPadThree
        '
        Me.cmdKeyPadThree.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdKeyPadThree.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdKeyPadThree.BtnStyle = MyXPButton.emunType.XPStyle.Flat
        Me.cmdKeyPadThree.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdKeyPadThree.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdKeyPadThree.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdKeyPadThree.ForeColor = System.Drawing.Color.Black
        Me.cmdKeyPadThree.Location = New System.Drawing.Point(99, 97)
        Me.cmdKeyPadThree.Name = "cmdKeyPadThree"
        Me.cmdKeyPadThree.Size = New System.Drawing.Size(48, 48)
        Me.cmdKeyPadThree.TabIndex = 2
        Me.cmdKeyPadThree.Text = "3"
        Me.cmdKeyPadThree.UseVisualStyleBackColor = True
        '
        'cmdKeyPadTwo
        '
        Me.cmdKeyPadTwo.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdKeyPadTwo.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdKeyPadTwo.BtnStyle = MyXPButton.emunType.XPStyle.Flat
        Me.cmdKeyPadTwo.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdKeyPadTwo.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdKeyPadTwo.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdKeyPadTwo.ForeColor = System.Drawing.Color.Black
        Me.cmdKeyPadTwo.Location = New System.Drawing.Point(51, 97)
        Me.cmdKeyPadTwo.Name = "cmdKeyPadTwo"
        Me.cmdKeyPadTwo.Size = New System.Drawing.Size(48, 48)
        Me.cmdKeyPadTwo.TabIndex = 1
        Me.cmdKeyPadTwo.Text = "2"
        Me.cmdKeyPadTwo.UseVisualStyleBackColor = True
        '
        'cmdKeyPadFour
        '
        Me.cmdKeyPadFour.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdKeyPadFour.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdKeyPadFour.BtnStyle = MyXPButton.emunType.XPStyle.Flat
        Me.cmdKeyPadFour.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdKeyPadFour.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdKeyPadFour.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdKeyPadFour.ForeColor = System.Drawing.Color.Black
        Me.cmdKeyPadFour.Location = New System.Drawing.Point(3, 50)
        Me.cmdKeyPadFour.Name = "cmdKeyPadFour"
        Me.cmdKeyPadFour.Size = New System.Drawing.Size(48, 48)
        Me.cmdKeyPadFour.TabIndex = 3
        Me.cmdKeyPadFour.Text = "4"
        Me.cmdKeyPadFour.UseVisualStyleBackColor = True
        '
        'txtMemberStaffGroup
        '
        Me.txtMemberStaffGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtMemberStaffGroup.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMemberStaffGroup.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtMemberStaffGroup.ForeColor = System.Drawing.Color.Black
        Me.txtMemberStaffGroup.Location = New System.Drawing.Point(129, 192)
        Me.txtMemberStaffGroup.Name = "txtMemberStaffGroup"
        Me.txtMemberStaffGroup.Size = New System.Drawing.Size(233, 27)
        Me.txtMemberStaffGroup.TabIndex = 70
        Me.txtMemberStaffGroup.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtMemberStaffName
        '
        Me.txtMemberStaffName.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtMemberStaffName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMemberStaffName.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtMemberStaffName.ForeColor = System.Drawing.Color.Black
        Me.txtMemberStaffName.Location = New System.Drawing.Point(129, 160)
        Me.txtMemberStaffName.Name = "txtMemberStaffName"
        Me.txtMemberStaffName.Size = New System.Drawing.Size(233, 27)
        Me.txtMemberStaffName.TabIndex = 71
        Me.txtMemberStaffName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdSearchMemberStaff
        '
        Me.cmdSearchMemberStaff.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdSearchMemberStaff.BackColor = System.Drawing.Color.Transparent
        Me.cmdSearchMemberStaff.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdSearchMemberStaff.BtnStyle = MyXPButton.emunType.XPStyle.UnSunken
        Me.cmdSearchMemberStaff.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdSearchMemberStaff.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.cmdSearchMemberStaff.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdSearchMemberStaff.ForeColor = System.Drawing.Color.Navy
        Me.cmdSearchMemberStaff.Image = CType(resources.GetObject("cmdSearchMemberStaff.Image"), System.Drawing.Image)
        Me.cmdSearchMemberStaff.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdSearchMemberStaff.Location = New System.Drawing.Point(129, 110)
        Me.cmdSearchMemberStaff.Name = "cmdSearchMemberStaff"
        Me.cmdSearchMemberStaff.Size = New System.Drawing.Size(236, 46)
        Me.cmdSearchMemberStaff.TabIndex = 66
        Me.cmdSearchMemberStaff.Text = "ค้นหาพนักงาน"
        Me.cmdSearchMemberStaff.UseVisualStyleBackColor = False
        '
        'lblMemberStaffGroup
        '
        Me.lblMemberStaffGroup.AutoSize = True
        Me.lblMemberStaffGroup.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblMemberStaffGroup.ForeColor = System.Drawing.Color.Navy
        Me.lblMemberStaffGroup.Location = New System.Drawing.Point(15, 196)
        Me.lblMemberStaffGroup.Name = "lblMemberStaffGroup"
        Me.lblMemberStaffGroup.Size = New System.Drawing.Size(110, 19)
        Me.lblMemberStaffGroup.TabIndex = 69
        Me.lblMemberStaffGroup.Text = "ตำแหน่งงาน :"
        Me.lblMemberStaffGroup.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblMemberStaffName
        '
        Me.lblMemberStaffName.AutoSize = True
        Me.lblMemberStaffName.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblMemberStaffName.ForeColor = System.Drawing.Color.Navy
        Me.lblMemberStaffName.Location = New System.Drawing.Point(12, 164)
        Me.lblMemberStaffName.Name = "lblMemberStaffName"
        Me.lblMemberStaffName.Size = New System.Drawing.Size(111, 19)
        Me.lblMemberStaffName.TabIndex = 68
        Me.lblMemberStaffName.Text = "ชื่อ-นามสกุล :"
        Me.lblMemberStaffName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblMemberStaffCode
        '
        Me.lblMemberStaffCode.AutoSize = True
        Me.lblMemberStaffCode.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblMemberStaffCode.ForeColor = System.Drawing.Color.Navy
        Me.lblMemberStaffCode.Location = New System.Drawing.Point(10, 81)
        Me.lblMemberStaffCode.Name = "lblMemberStaffCode"
        Me.lblMemberStaffCode.Size = New System.Drawing.Size(113, 19)
        Me.lblMemberStaffCode.TabIndex = 67
        Me.lblMemberStaffCode.Text = "รหัสพนักงาน :"
        Me.lblMemberStaffCode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtMemberStaffCode
        '
        Me.txtMemberStaffCode.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtMemberStaffCode.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtMemberStaffCode.Location = New System.Drawing.Point(129, 75)
        Me.txtMemberStaffCode.MaxLength = 50
        Me.txtMemberStaffCode.Name = "txtMemberStaffCode"
        Me.txtMemberStaffCode.Size = New System.Drawing.Size(236, 30)
        Me.txtMemberStaffCode.TabIndex = 65
        Me.txtMemberStaffCode.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'xcmdSearchMemberByManual
        '
        Me.xcmdSearchMemberByManual.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdSearchMemberByManual.BackColor = System.Drawing.Color.Transparent
        Me.xcmdSearchMemberByManual.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdSearchMemberByManual.BtnStyle = MyXPButton.emunType.XPStyle.UnSunken
        Me.xcmdSearchMemberByManual.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdSearchMemberByManual.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdSearchMemberByManual.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdSearchMemberByManual.ForeColor = System.Drawing.Color.Navy
        Me.xcmdSearchMemberByManual.Image = CType(resources.GetObject("xcmdSearchMemberByManual.Image"), System.Drawing.Image)
        Me.xcmdSearchMemberByManual.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.xcmdSearchMemberByManual.Location = New System.Drawing.Point(318, 66)
        Me.xcmdSearchMemberByManual.Name = "xcmdSearchMemberByManual"
        Me.xcmdSearchMemberByManual.Size = New System.Drawing.Size(47, 44)
        Me.xcmdSearchMemberByManual.TabIndex = 75
        Me.xcmdSearchMemberByManual.UseVisualStyleBackColor = False
        '
        'xcmdEditManualSelectPromotion
        '
        Me.xcmdEditManualSelectPromotion.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdEditManualSelectPromotion.BackColor = System.Drawing.Color.Transparent
        Me.xcmdEditManualSelectPromotion.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdEditManualSelectPromotion.BtnStyle = MyXPButton.emunType.XPStyle.Flat
        Me.xcmdEditManualSelectPromotion.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdEditManualSelectPromotion.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.xcmdEditManualSelectPromotion.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdEditManualSelectPromotion.ForeColor = System.Drawing.Color.Navy
        Me.xcmdEditManualSelectPromotion.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdEditManualSelectPromotion.Location = New System.Drawing.Point(776, 75)
        Me.xcmdEditManualSelectPromotion.Name = "xcmdEditManualSelectPromotion"
        Me.xcmdEditManualSelectPromotion.Size = New System.Drawing.Size(153, 63)
        Me.xcmdEditManualSelectPromotion.TabIndex = 76
        Me.xcmdEditManualSelectPromotion.Text = "แก้ไขรายการที่ลด"
        Me.xcmdEditManualSelectPromotion.UseVisualStyleBackColor = False
        '
        'xcmdUsePromotionPackage
        '
        Me.xcmdUsePromotionPackage.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdUsePromotionPackage.BackColor = System.Drawing.Color.Transparent
        Me.xcmdUsePromotionPackage.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdUsePromotionPackage.BtnStyle = MyXPButton.emunType.XPStyle.Flat
        Me.xcmdUsePromotionPackage.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdUsePromotionPackage.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.xcmdUsePromotionPackage.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdUsePromotionPackage.ForeColor = System.Drawing.Color.Navy
        Me.xcmdUsePromotionPackage.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdUsePromotionPackage.Location = New System.Drawing.Point(776, 156)
        Me.xcmdUsePromotionPackage.Name = "xcmdUsePromotionPackage"
        Me.xcmdUsePromotionPackage.Size = New System.Drawing.Size(153, 64)
        Me.xcmdUsePromotionPackage.TabIndex = 77
        Me.xcmdUsePromotionPackage.Text = "Promotion Package"
        Me.xcmdUsePromotionPackage.UseVisualStyleBackColor = False
        '
        'frmMemberStaffDiscount
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(7, 19)
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(954, 610)
        Me.Controls.Add(Me.xcmdUsePromotionPackage)
        Me.Controls.Add(Me.xcmdEditManualSelectPromotion)
        Me.Controls.Add(Me.xcmdSearchMemberByManual)
        Me.Controls.Add(Me.cmdClearDiscount)
        Me.Controls.Add(Me.pnlHeader)
        Me.Controls.Add(Me.cmdSubmitDiscount)
        Me.Controls.Add(Me.grbOrderDetail)
        Me.Controls.Add(Me.pnlKeyPad)
        Me.Controls.Add(Me.lblMemberStaffName)
        Me.Controls.Add(Me.txtMemberStaffGroup)
        Me.Controls.Add(Me.txtMemberStaffCode)
        Me.Controls.Add(Me.txtMemberStaffName)
        Me.Controls.Add(Me.lblMemberStaffCode)
        Me.Controls.Add(Me.lblMemberStaffGroup)
        Me.Controls.Add(Me.cmdSearchMemberStaff)
        Me.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMemberStaffDiscount"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ส่วนลดสมาชิก/ พนักงาน"
        Me.grbOrderDetail.ResumeLayout(False)
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        CType(Me.picHeader, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlKeyPad.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents grbOrderDetail As System.Windows.Forms.GroupBox
    Friend WithEvents lblTotal As System.Windows.Forms.Label
    Friend WithEvents xcmdUsePromotionPackage As MyXPButton.MyXPButton
    Friend WithEvents lvwDisplayOrderDetail As System.Windows.Forms.ListView
    Friend WithEvents chdOrder As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdProductName As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdProductAmount As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdTotalPrice As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdSalePrice As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdMSDiscountPrice As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdDiscountPrice As System.Windows.Forms.ColumnHeader
    Friend WithEvents pnlHeader As ExtendedDotNET.Controls.Panels.Panel
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents cmdClearDiscount As MyXPButton.MyXPButton
    Friend WithEvents cmdSubmitDiscount As MyXPButton.MyXPButton
    Friend WithEvents pnlKeyPad As System.Windows.Forms.Panel
    Friend WithEvents cmdKeyPadSeven As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadClear As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadSix As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadBack As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadEight As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadZero As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadOne As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadFive As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadNine As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadThree As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadTwo As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadFour As MyXPButton.MyXPButton
    Friend WithEvents txtMemberStaffGroup As System.Windows.Forms.Label
    Friend WithEvents txtMemberStaffName As System.Windows.Forms.Label
    Friend WithEvents cmdSearchMemberStaff As MyXPButton.MyXPButton
    Friend WithEvents lblMemberStaffGroup As System.Windows.Forms.Label
    Friend WithEvents lblMemberStaffName As System.Windows.Forms.Label
    Friend WithEvents lblMemberStaffCode As System.Windows.Forms.Label
    Friend WithEvents txtMemberStaffCode As System.Windows.Forms.TextBox
    Friend WithEvents cmdCancel As MyXPButton.MyXPButton
    Friend WithEvents picHeader As System.Windows.Forms.PictureBox
    Friend WithEvents lblSalePrice As System.Windows.Forms.Label
    Friend WithEvents xcmdSearchMemberByManual As MyXPButton.MyXPButton
    Friend WithEvents xcmdEditManualSelectPromotion As MyXPButton.MyXPButton
End Class
