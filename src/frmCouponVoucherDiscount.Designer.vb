Partial Class frmCouponVoucherDiscount
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents cmdColEditManualSelectPromotion As XPTable.Models.ButtonColumn
    Friend WithEvents txtCouponVoucherHeaderCode As System.Windows.Forms.TextBox
    Friend WithEvents lblVoucherCouponHeader As System.Windows.Forms.Label
    Friend WithEvents grbOrderDetail As System.Windows.Forms.GroupBox
    Friend WithEvents lblTotal As System.Windows.Forms.Label
    Friend WithEvents lvwDisplayOrderDetail As System.Windows.Forms.ListView
    Friend WithEvents chdOrder As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdProductName As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdProductAmount As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdTotalPrice As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdDiscountPrice As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdCVDiscountPrice As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdSalePrice As System.Windows.Forms.ColumnHeader
    Friend WithEvents pnlHeader As ExtendedDotNET.Controls.Panels.Panel
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents pnlAddDeleteCouponVoucher As ExtendedDotNET.Controls.Panels.Panel
    Friend WithEvents cmdCancel As MyXPButton.MyXPButton
    Friend WithEvents picHeader As System.Windows.Forms.PictureBox
    Friend WithEvents cmdInsertCouponVoucher As MyXPButton.MyXPButton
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
    Friend WithEvents xptEditCouponVoucher As XPTable.Models.Table
    Friend WithEvents tmlCouponVoucherDiscount As XPTable.Models.TableModel
    Friend WithEvents cmlCouponVoucherDiscount As XPTable.Models.ColumnModel
    Friend WithEvents txtColNo As XPTable.Models.TextColumn
    Friend WithEvents txtColCouponVoucherNumber As XPTable.Models.TextColumn
    Friend WithEvents cmdColDeleteCouponVoucher As XPTable.Models.ButtonColumn
    Friend WithEvents lblSalePrice As System.Windows.Forms.Label
    Friend WithEvents lblNothing As System.Windows.Forms.Label
    Friend WithEvents txtCouponVoucherNumber As System.Windows.Forms.TextBox

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCouponVoucherDiscount))
        Me.txtCouponVoucherHeaderCode = New System.Windows.Forms.TextBox
        Me.lblVoucherCouponHeader = New System.Windows.Forms.Label
        Me.grbOrderDetail = New System.Windows.Forms.GroupBox
        Me.lblSalePrice = New System.Windows.Forms.Label
        Me.lblTotal = New System.Windows.Forms.Label
        Me.lvwDisplayOrderDetail = New System.Windows.Forms.ListView
        Me.chdOrder = New System.Windows.Forms.ColumnHeader
        Me.chdProductName = New System.Windows.Forms.ColumnHeader
        Me.chdProductAmount = New System.Windows.Forms.ColumnHeader
        Me.chdTotalPrice = New System.Windows.Forms.ColumnHeader
        Me.chdDiscountPrice = New System.Windows.Forms.ColumnHeader
        Me.chdCVDiscountPrice = New System.Windows.Forms.ColumnHeader
        Me.chdSalePrice = New System.Windows.Forms.ColumnHeader
        Me.pnlHeader = New ExtendedDotNET.Controls.Panels.Panel
        Me.cmdCancel = New MyXPButton.MyXPButton
        Me.picHeader = New System.Windows.Forms.PictureBox
        Me.lblHeader = New System.Windows.Forms.Label
        Me.pnlAddDeleteCouponVoucher = New ExtendedDotNET.Controls.Panels.Panel
        Me.lblNothing = New System.Windows.Forms.Label
        Me.txtCouponVoucherNumber = New System.Windows.Forms.TextBox
        Me.cmdInsertCouponVoucher = New MyXPButton.MyXPButton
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
        Me.xptEditCouponVoucher = New XPTable.Models.Table
        Me.cmlCouponVoucherDiscount = New XPTable.Models.ColumnModel
        Me.txtColNo = New XPTable.Models.TextColumn
        Me.txtColCouponVoucherNumber = New XPTable.Models.TextColumn
        Me.cmdColDeleteCouponVoucher = New XPTable.Models.ButtonColumn
        Me.cmdColEditManualSelectPromotion = New XPTable.Models.ButtonColumn
        Me.tmlCouponVoucherDiscount = New XPTable.Models.TableModel
        Me.grbOrderDetail.SuspendLayout()
        Me.pnlHeader.SuspendLayout()
        CType(Me.picHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlAddDeleteCouponVoucher.SuspendLayout()
        Me.pnlKeyPad.SuspendLayout()
        CType(Me.xptEditCouponVoucher, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'txtCouponVoucherHeaderCode
        '
        Me.txtCouponVoucherHeaderCode.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtCouponVoucherHeaderCode.Location = New System.Drawing.Point(18, 67)
        Me.txtCouponVoucherHeaderCode.Name = "txtCouponVoucherHeaderCode"
        Me.txtCouponVoucherHeaderCode.Size = New System.Drawing.Size(169, 26)
        Me.txtCouponVoucherHeaderCode.TabIndex = 0
        '
        'lblVoucherCouponHeader
        '
        Me.lblVoucherCouponHeader.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblVoucherCouponHeader.ForeColor = System.Drawing.Color.Navy
        Me.lblVoucherCouponHeader.Location = New System.Drawing.Point(15, 40)
        Me.lblVoucherCouponHeader.Name = "lblVoucherCouponHeader"
        Me.lblVoucherCouponHeader.Size = New System.Drawing.Size(272, 24)
        Me.lblVoucherCouponHeader.TabIndex = 70
        Me.lblVoucherCouponHeader.Text = "กรุณาใส่หมายเลขคูปอง"
        '
        'grbOrderDetail
        '
        Me.grbOrderDetail.Controls.Add(Me.lblSalePrice)
        Me.grbOrderDetail.Controls.Add(Me.lblTotal)
        Me.grbOrderDetail.Controls.Add(Me.lvwDisplayOrderDetail)
        Me.grbOrderDetail.Location = New System.Drawing.Point(12, 327)
        Me.grbOrderDetail.Name = "grbOrderDetail"
        Me.grbOrderDetail.Size = New System.Drawing.Size(927, 325)
        Me.grbOrderDetail.TabIndex = 2
        Me.grbOrderDetail.TabStop = False
        '
        'lblSalePrice
        '
        Me.lblSalePrice.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblSalePrice.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSalePrice.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblSalePrice.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblSalePrice.Location = New System.Drawing.Point(705, 291)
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
        Me.lblTotal.Location = New System.Drawing.Point(526, 291)
        Me.lblTotal.Name = "lblTotal"
        Me.lblTotal.Size = New System.Drawing.Size(173, 24)
        Me.lblTotal.TabIndex = 1
        Me.lblTotal.Text = "ราคารวมทั้งหมด"
        '
        'lvwDisplayOrderDetail
        '
        Me.lvwDisplayOrderDetail.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chdOrder, Me.chdProductName, Me.chdProductAmount, Me.chdTotalPrice, Me.chdDiscountPrice, Me.chdCVDiscountPrice, Me.chdSalePrice})
        Me.lvwDisplayOrderDetail.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lvwDisplayOrderDetail.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lvwDisplayOrderDetail.FullRowSelect = True
        Me.lvwDisplayOrderDetail.GridLines = True
        Me.lvwDisplayOrderDetail.Location = New System.Drawing.Point(8, 16)
        Me.lvwDisplayOrderDetail.MultiSelect = False
        Me.lvwDisplayOrderDetail.Name = "lvwDisplayOrderDetail"
        Me.lvwDisplayOrderDetail.Size = New System.Drawing.Size(905, 272)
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
        Me.chdProductName.Width = 326
        '
        'chdProductAmount
        '
        Me.chdProductAmount.Text = "  จำนวน"
        Me.chdProductAmount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.chdProductAmount.Width = 79
        '
        'chdTotalPrice
        '
        Me.chdTotalPrice.Text = "ราคารวม       "
        Me.chdTotalPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.chdTotalPrice.Width = 112
        '
        'chdDiscountPrice
        '
        Me.chdDiscountPrice.Text = "ส่วนลดอื่น"
        Me.chdDiscountPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.chdDiscountPrice.Width = 110
        '
        'chdCVDiscountPrice
        '
        Me.chdCVDiscountPrice.Text = "ส่วนลด"
        Me.chdCVDiscountPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.chdCVDiscountPrice.Width = 110
        '
        'chdSalePrice
        '
        Me.chdSalePrice.Text = "ราคาขายจริง  "
        Me.chdSalePrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.chdSalePrice.Width = 110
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
        Me.pnlHeader.Size = New System.Drawing.Size(949, 67)
        Me.pnlHeader.Style = ExtendedDotNET.Controls.BorderStyle.ThinSolid
        Me.pnlHeader.TabIndex = 0
        Me.pnlHeader.TextAntialias = True
        '
        'cmdCancel
        '
        Me.cmdCancel.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdCancel.BackColor = System.Drawing.Color.Transparent
        Me.cmdCancel.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdCancel.BtnStyle = MyXPButton.emunType.XPStyle.FlatThin
        Me.cmdCancel.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdCancel.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.Color.Maroon
        Me.cmdCancel.Location = New System.Drawing.Point(811, 9)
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
        Me.picHeader.Location = New System.Drawing.Point(20, 9)
        Me.picHeader.Name = "picHeader"
        Me.picHeader.Size = New System.Drawing.Size(51, 50)
        Me.picHeader.TabIndex = 48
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
        Me.lblHeader.Size = New System.Drawing.Size(134, 38)
        Me.lblHeader.TabIndex = 3
        Me.lblHeader.Text = "ส่วนลดคูปอง"
        '
        'pnlAddDeleteCouponVoucher
        '
        Me.pnlAddDeleteCouponVoucher.Border = True
        Me.pnlAddDeleteCouponVoucher.BorderColor = System.Drawing.SystemColors.ActiveCaption
        Me.pnlAddDeleteCouponVoucher.BorderWidth = 1
        Me.pnlAddDeleteCouponVoucher.Caption = True
        Me.pnlAddDeleteCouponVoucher.CaptionBeginColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlAddDeleteCouponVoucher.CaptionEndColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlAddDeleteCouponVoucher.CaptionGradientDirection = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        Me.pnlAddDeleteCouponVoucher.CaptionHeight = 32
        Me.pnlAddDeleteCouponVoucher.CaptionText = "คูปอง/ Voucher"
        Me.pnlAddDeleteCouponVoucher.CaptionTextAlignment = System.Drawing.StringAlignment.Near
        Me.pnlAddDeleteCouponVoucher.CaptionTextColor = System.Drawing.Color.Navy
        Me.pnlAddDeleteCouponVoucher.Controls.Add(Me.lblNothing)
        Me.pnlAddDeleteCouponVoucher.Controls.Add(Me.txtCouponVoucherNumber)
        Me.pnlAddDeleteCouponVoucher.Controls.Add(Me.cmdInsertCouponVoucher)
        Me.pnlAddDeleteCouponVoucher.Controls.Add(Me.pnlKeyPad)
        Me.pnlAddDeleteCouponVoucher.Controls.Add(Me.lblVoucherCouponHeader)
        Me.pnlAddDeleteCouponVoucher.Controls.Add(Me.xptEditCouponVoucher)
        Me.pnlAddDeleteCouponVoucher.Controls.Add(Me.txtCouponVoucherHeaderCode)
        Me.pnlAddDeleteCouponVoucher.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.pnlAddDeleteCouponVoucher.GradientDirection = System.Drawing.Drawing2D.LinearGradientMode.ForwardDiagonal
        Me.pnlAddDeleteCouponVoucher.GradientEnd = System.Drawing.Color.White
        Me.pnlAddDeleteCouponVoucher.GradientStart = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.pnlAddDeleteCouponVoucher.IconVisible = True
        Me.pnlAddDeleteCouponVoucher.Location = New System.Drawing.Point(18, 73)
        Me.pnlAddDeleteCouponVoucher.Name = "pnlAddDeleteCouponVoucher"
        Me.pnlAddDeleteCouponVoucher.PanelIcon = CType(resources.GetObject("pnlAddDeleteCouponVoucher.PanelIcon"), System.Drawing.Icon)
        Me.pnlAddDeleteCouponVoucher.Size = New System.Drawing.Size(921, 258)
        Me.pnlAddDeleteCouponVoucher.Style = ExtendedDotNET.Controls.BorderStyle.ThinSolid
        Me.pnlAddDeleteCouponVoucher.TabIndex = 1
        Me.pnlAddDeleteCouponVoucher.TextAntialias = True
        '
        'lblNothing
        '
        Me.lblNothing.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblNothing.ForeColor = System.Drawing.Color.Navy
        Me.lblNothing.Location = New System.Drawing.Point(190, 68)
        Me.lblNothing.Name = "lblNothing"
        Me.lblNothing.Size = New System.Drawing.Size(24, 24)
        Me.lblNothing.TabIndex = 75
        Me.lblNothing.Text = "/"
        '
        'txtCouponVoucherNumber
        '
        Me.txtCouponVoucherNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtCouponVoucherNumber.Location = New System.Drawing.Point(216, 66)
        Me.txtCouponVoucherNumber.Name = "txtCouponVoucherNumber"
        Me.txtCouponVoucherNumber.Size = New System.Drawing.Size(156, 26)
        Me.txtCouponVoucherNumber.TabIndex = 1
        '
        'cmdInsertCouponVoucher
        '
        Me.cmdInsertCouponVoucher.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdInsertCouponVoucher.BackColor = System.Drawing.Color.Transparent
        Me.cmdInsertCouponVoucher.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdInsertCouponVoucher.BtnStyle = MyXPButton.emunType.XPStyle.NoTheme
        Me.cmdInsertCouponVoucher.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdInsertCouponVoucher.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdInsertCouponVoucher.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdInsertCouponVoucher.ForeColor = System.Drawing.Color.Navy
        Me.cmdInsertCouponVoucher.Image = CType(resources.GetObject("cmdInsertCouponVoucher.Image"), System.Drawing.Image)
        Me.cmdInsertCouponVoucher.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdInsertCouponVoucher.Location = New System.Drawing.Point(216, 99)
        Me.cmdInsertCouponVoucher.Name = "cmdInsertCouponVoucher"
        Me.cmdInsertCouponVoucher.Size = New System.Drawing.Size(156, 63)
        Me.cmdInsertCouponVoucher.TabIndex = 3
        Me.cmdInsertCouponVoucher.Text = "บันทึกหมายเลข Voucher"
        Me.cmdInsertCouponVoucher.UseVisualStyleBackColor = False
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
        Me.pnlKeyPad.Location = New System.Drawing.Point(15, 98)
        Me.pnlKeyPad.Name = "pnlKeyPad"
        Me.pnlKeyPad.Size = New System.Drawing.Size(199, 150)
        Me.pnlKeyPad.TabIndex = 2
        '
        'cmdKeyPadSeven
        '
        Me.cmdKeyPadSeven.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdKeyPadSeven.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdKeyPadSeven.BtnStyle = MyXPButton.emunType.XPStyle.NoTheme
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
        Me.cmdKeyPadClear.BtnStyle = MyXPButton.emunType.XPStyle.NoTheme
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
        Me.cmdKeyPadSix.BtnStyle = MyXPButton.emunType.XPStyle.NoTheme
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
        Me.cmdKeyPadBack.BtnStyle = MyXPButton.emunType.XPStyle.NoTheme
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
        Me.cmdKeyPadEight.BtnStyle = MyXPButton.emunType.XPStyle.NoTheme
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
        Me.cmdKeyPadZero.BtnStyle = MyXPButton.emunType.XPStyle.NoTheme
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
        Me.cmdKeyPadOne.BtnStyle = MyXPButton.emunType.XPStyle.NoTheme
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
        Me.cmdKeyPadFive.BtnStyle = MyXPButton.emunType.XPStyle.NoTheme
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
        Me.cmdKeyPadNine.BtnStyle = MyXPButton.emunType.XPStyle.NoTheme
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
        Me.cmdKeyPadThree.BtnStyle = MyXPButton.emunType.XPStyle.NoTheme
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
        Me.cmdKeyPadTwo.BtnStyle = MyXPButton.emunType.XPStyle.NoTheme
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
        Me.cmdKeyPadFour.BtnStyle = MyXPButton.emunType.XPStyle.NoTheme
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
        'xptEditCouponVoucher
        '
        Me.xptEditCouponVoucher.AlternatingRowColor = System.Drawing.Color.PowderBlue
        Me.xptEditCouponVoucher.ColumnModel = Me.cmlCouponVoucherDiscount
        Me.xptEditCouponVoucher.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xptEditCouponVoucher.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.xptEditCouponVoucher.FullRowSelect = True
        Me.xptEditCouponVoucher.GridColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.xptEditCouponVoucher.GridLines = XPTable.Models.GridLines.Both
        Me.xptEditCouponVoucher.GridLineStyle = XPTable.Models.GridLineStyle.Dash
        Me.xptEditCouponVoucher.HeaderFont = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xptEditCouponVoucher.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.xptEditCouponVoucher.Location = New System.Drawing.Point(379, 40)
        Me.xptEditCouponVoucher.Name = "xptEditCouponVoucher"
        Me.xptEditCouponVoucher.NoItemsText = ""
        Me.xptEditCouponVoucher.Size = New System.Drawing.Size(528, 202)
        Me.xptEditCouponVoucher.TabIndex = 4
        Me.xptEditCouponVoucher.TableModel = Me.tmlCouponVoucherDiscount
        Me.xptEditCouponVoucher.Text = "table1"
        '
        'cmlCouponVoucherDiscount
        '
        Me.cmlCouponVoucherDiscount.Columns.AddRange(New XPTable.Models.Column() {Me.txtColNo, Me.txtColCouponVoucherNumber, Me.cmdColDeleteCouponVoucher, Me.cmdColEditManualSelectPromotion})
        '
        'txtColNo
        '
        Me.txtColNo.Width = 30
        '
        'txtColCouponVoucherNumber
        '
        Me.txtColCouponVoucherNumber.Editable = False
        Me.txtColCouponVoucherNumber.Text = "หมายเลข Voucher"
        Me.txtColCouponVoucherNumber.Width = 320
        '
        'cmdColDeleteCouponVoucher
        '
        Me.cmdColDeleteCouponVoucher.Text = ""
        Me.cmdColDeleteCouponVoucher.Width = 100
        '
        'cmdColEditManualSelectPromotion
        '
        Me.cmdColEditManualSelectPromotion.Width = 100
        '
        'tmlCouponVoucherDiscount
        '
        Me.tmlCouponVoucherDiscount.RowHeight = 30
        '
        'frmCouponVoucherDiscount
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(7, 19)
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(949, 668)
        Me.Controls.Add(Me.pnlAddDeleteCouponVoucher)
        Me.Controls.Add(Me.pnlHeader)
        Me.Controls.Add(Me.grbOrderDetail)
        Me.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCouponVoucherDiscount"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ส่วนลดคูปอง/ Voucher"
        Me.grbOrderDetail.ResumeLayout(False)
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        CType(Me.picHeader, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlAddDeleteCouponVoucher.ResumeLayout(False)
        Me.pnlAddDeleteCouponVoucher.PerformLayout()
        Me.pnlKeyPad.ResumeLayout(False)
        CType(Me.xptEditCouponVoucher, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
