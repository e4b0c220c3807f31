<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFastDiscount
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFastDiscount))
        Me.grbOrderDetail = New System.Windows.Forms.GroupBox
        Me.lblTotal = New System.Windows.Forms.Label
        Me.lvwDisplayOrderDetail = New System.Windows.Forms.ListView
        Me.chdOrder = New System.Windows.Forms.ColumnHeader
        Me.chdProductName = New System.Windows.Forms.ColumnHeader
        Me.chdProductAmount = New System.Windows.Forms.ColumnHeader
        Me.chdTotalPrice = New System.Windows.Forms.ColumnHeader
        Me.chdCurrentDiscountPrice = New System.Windows.Forms.ColumnHeader
        Me.chdSalePrice = New System.Windows.Forms.ColumnHeader
        Me.lblSalePrice = New System.Windows.Forms.Label
        Me.pnlHeader = New ExtendedDotNET.Controls.Panels.Panel
        Me.picHeader = New System.Windows.Forms.PictureBox
        Me.cmdCancel = New MyXPButton.MyXPButton
        Me.lblHeader = New System.Windows.Forms.Label
        Me.chkSkipMemberDiscount = New System.Windows.Forms.CheckBox
        Me.chkSkipPriceDiscount = New System.Windows.Forms.CheckBox
        Me.cmdClearAllDiscount = New MyXPButton.MyXPButton
        Me.pnlFastDiscountButton = New System.Windows.Forms.Panel
        Me.cmdFastDiscount20 = New MyXPButton.MyXPButton
        Me.cmdFastDiscount19 = New MyXPButton.MyXPButton
        Me.cmdFastDiscount22 = New MyXPButton.MyXPButton
        Me.cmdFastDiscount18 = New MyXPButton.MyXPButton
        Me.cmdFastDiscount21 = New MyXPButton.MyXPButton
        Me.cmdFastDiscount17 = New MyXPButton.MyXPButton
        Me.cmdFastDiscount13 = New MyXPButton.MyXPButton
        Me.cmdFastDiscount16 = New MyXPButton.MyXPButton
        Me.cmdFastDiscount12 = New MyXPButton.MyXPButton
        Me.cmdFastDiscount15 = New MyXPButton.MyXPButton
        Me.cmdFastDiscount11 = New MyXPButton.MyXPButton
        Me.cmdFastDiscount14 = New MyXPButton.MyXPButton
        Me.cmdFastDiscount10 = New MyXPButton.MyXPButton
        Me.cmdFastDiscount9 = New MyXPButton.MyXPButton
        Me.cmdNextDiscount = New MyXPButton.MyXPButton
        Me.cmdFastDiscount5 = New MyXPButton.MyXPButton
        Me.cmdFastDiscount8 = New MyXPButton.MyXPButton
        Me.cmdFastDiscount4 = New MyXPButton.MyXPButton
        Me.cmdFastDiscount7 = New MyXPButton.MyXPButton
        Me.cmdFastDiscount3 = New MyXPButton.MyXPButton
        Me.cmdFastDiscount6 = New MyXPButton.MyXPButton
        Me.cmdFastDiscount2 = New MyXPButton.MyXPButton
        Me.cmdPreviousDiscount = New MyXPButton.MyXPButton
        Me.cmdFastDiscount1 = New MyXPButton.MyXPButton
        Me.chkCalculateServiceCharge = New System.Windows.Forms.CheckBox
        Me.chkSkipCalculateExcludeVAT = New System.Windows.Forms.CheckBox
        Me.grbOrderDetail.SuspendLayout()
        Me.pnlHeader.SuspendLayout()
        CType(Me.picHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlFastDiscountButton.SuspendLayout()
        Me.SuspendLayout()
        '
        'grbOrderDetail
        '
        Me.grbOrderDetail.Controls.Add(Me.lblTotal)
        Me.grbOrderDetail.Controls.Add(Me.lvwDisplayOrderDetail)
        Me.grbOrderDetail.Controls.Add(Me.lblSalePrice)
        Me.grbOrderDetail.Location = New System.Drawing.Point(5, 267)
        Me.grbOrderDetail.Name = "grbOrderDetail"
        Me.grbOrderDetail.Size = New System.Drawing.Size(763, 347)
        Me.grbOrderDetail.TabIndex = 2
        Me.grbOrderDetail.TabStop = False
        '
        'lblTotal
        '
        Me.lblTotal.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblTotal.ForeColor = System.Drawing.Color.Navy
        Me.lblTotal.Location = New System.Drawing.Point(378, 314)
        Me.lblTotal.Name = "lblTotal"
        Me.lblTotal.Size = New System.Drawing.Size(184, 24)
        Me.lblTotal.TabIndex = 1
        Me.lblTotal.Text = "ราคารวมทั้งหมด"
        '
        'lvwDisplayOrderDetail
        '
        Me.lvwDisplayOrderDetail.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chdOrder, Me.chdProductName, Me.chdProductAmount, Me.chdTotalPrice, Me.chdCurrentDiscountPrice, Me.chdSalePrice})
        Me.lvwDisplayOrderDetail.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lvwDisplayOrderDetail.ForeColor = System.Drawing.Color.FromArgb(0, 0, 192)
        Me.lvwDisplayOrderDetail.FullRowSelect = True
        Me.lvwDisplayOrderDetail.GridLines = True
        Me.lvwDisplayOrderDetail.Location = New System.Drawing.Point(8, 16)
        Me.lvwDisplayOrderDetail.MultiSelect = False
        Me.lvwDisplayOrderDetail.Name = "lvwDisplayOrderDetail"
        Me.lvwDisplayOrderDetail.Size = New System.Drawing.Size(749, 289)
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
        Me.chdProductName.Width = 311
        '
        'chdProductAmount
        '
        Me.chdProductAmount.Text = "  จำนวน"
        Me.chdProductAmount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.chdProductAmount.Width = 74
        '
        'chdTotalPrice
        '
        Me.chdTotalPrice.Text = "ราคารวม       "
        Me.chdTotalPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.chdTotalPrice.Width = 112
        '
        'chdCurrentDiscountPrice
        '
        Me.chdCurrentDiscountPrice.Text = "ส่วนลด"
        Me.chdCurrentDiscountPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.chdCurrentDiscountPrice.Width = 100
        '
        'chdSalePrice
        '
        Me.chdSalePrice.Text = "ราคาขายจริง  "
        Me.chdSalePrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.chdSalePrice.Width = 107
        '
        'lblSalePrice
        '
        Me.lblSalePrice.BackColor = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.lblSalePrice.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSalePrice.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblSalePrice.ForeColor = System.Drawing.Color.FromArgb(0, 0, 192)
        Me.lblSalePrice.Location = New System.Drawing.Point(568, 308)
        Me.lblSalePrice.Name = "lblSalePrice"
        Me.lblSalePrice.Size = New System.Drawing.Size(173, 30)
        Me.lblSalePrice.TabIndex = 84
        Me.lblSalePrice.Text = "0.00"
        Me.lblSalePrice.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlHeader
        '
        Me.pnlHeader.Border = True
        Me.pnlHeader.BorderColor = System.Drawing.Color.Gray
        Me.pnlHeader.BorderWidth = 1
        Me.pnlHeader.Caption = False
        Me.pnlHeader.CaptionBeginColor = System.Drawing.Color.FromArgb(255, 225, 155)
        Me.pnlHeader.CaptionEndColor = System.Drawing.Color.FromArgb(255, 165, 78)
        Me.pnlHeader.CaptionGradientDirection = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
        Me.pnlHeader.CaptionHeight = 24
        Me.pnlHeader.CaptionText = "Panel"
        Me.pnlHeader.CaptionTextAlignment = System.Drawing.StringAlignment.Near
        Me.pnlHeader.CaptionTextColor = System.Drawing.Color.FromArgb(0, 0, 0)
        Me.pnlHeader.Controls.Add(Me.picHeader)
        Me.pnlHeader.Controls.Add(Me.cmdCancel)
        Me.pnlHeader.Controls.Add(Me.lblHeader)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Font = New System.Drawing.Font("Arial", 14.0!)
        Me.pnlHeader.GradientDirection = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
        Me.pnlHeader.GradientEnd = System.Drawing.Color.FromArgb(175, 210, 255)
        Me.pnlHeader.GradientStart = System.Drawing.Color.FromArgb(227, 239, 255)
        Me.pnlHeader.IconVisible = False
        Me.pnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.PanelIcon = Nothing
        Me.pnlHeader.Size = New System.Drawing.Size(951, 67)
        Me.pnlHeader.Style = ExtendedDotNET.Controls.BorderStyle.Rounded
        Me.pnlHeader.TabIndex = 0
        Me.pnlHeader.TextAntialias = True
        '
        'picHeader
        '
        Me.picHeader.BackColor = System.Drawing.Color.Transparent
        Me.picHeader.Image = CType(resources.GetObject("picHeader.Image"), System.Drawing.Image)
        Me.picHeader.Location = New System.Drawing.Point(14, 12)
        Me.picHeader.Name = "picHeader"
        Me.picHeader.Size = New System.Drawing.Size(51, 50)
        Me.picHeader.TabIndex = 49
        Me.picHeader.TabStop = False
        '
        'cmdCancel
        '
        Me.cmdCancel.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdCancel.BackColor = System.Drawing.Color.Transparent
        Me.cmdCancel.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdCancel.BtnStyle = MyXPButton.emunType.XPStyle.OliveGreen
        Me.cmdCancel.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdCancel.ButtonColorB = System.Drawing.Color.FromArgb(240, 240, 234)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.Color.Maroon
        Me.cmdCancel.Location = New System.Drawing.Point(818, 9)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 43)
        Me.cmdCancel.TabIndex = 47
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
        Me.lblHeader.Size = New System.Drawing.Size(135, 38)
        Me.lblHeader.TabIndex = 3
        Me.lblHeader.Text = "ส่วนลดสินค้า"
        '
        'chkSkipMemberDiscount
        '
        Me.chkSkipMemberDiscount.AutoSize = True
        Me.chkSkipMemberDiscount.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.chkSkipMemberDiscount.ForeColor = System.Drawing.Color.Navy
        Me.chkSkipMemberDiscount.Location = New System.Drawing.Point(774, 324)
        Me.chkSkipMemberDiscount.Name = "chkSkipMemberDiscount"
        Me.chkSkipMemberDiscount.Size = New System.Drawing.Size(145, 20)
        Me.chkSkipMemberDiscount.TabIndex = 27
        Me.chkSkipMemberDiscount.Text = "ไม่คิดส่วนลดสมาชิก"
        Me.chkSkipMemberDiscount.UseVisualStyleBackColor = True
        '
        'chkSkipPriceDiscount
        '
        Me.chkSkipPriceDiscount.AutoSize = True
        Me.chkSkipPriceDiscount.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.chkSkipPriceDiscount.ForeColor = System.Drawing.Color.Navy
        Me.chkSkipPriceDiscount.Location = New System.Drawing.Point(774, 282)
        Me.chkSkipPriceDiscount.Name = "chkSkipPriceDiscount"
        Me.chkSkipPriceDiscount.Size = New System.Drawing.Size(132, 20)
        Me.chkSkipPriceDiscount.TabIndex = 28
        Me.chkSkipPriceDiscount.Text = "ไม่คิดส่วนลดราคา"
        Me.chkSkipPriceDiscount.UseVisualStyleBackColor = True
        '
        'cmdClearAllDiscount
        '
        Me.cmdClearAllDiscount.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdClearAllDiscount.BackColor = System.Drawing.Color.Transparent
        Me.cmdClearAllDiscount.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdClearAllDiscount.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdClearAllDiscount.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdClearAllDiscount.ButtonColorB = System.Drawing.Color.FromArgb(255, 192, 192)
        Me.cmdClearAllDiscount.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClearAllDiscount.ForeColor = System.Drawing.Color.Navy
        Me.cmdClearAllDiscount.Image = CType(resources.GetObject("cmdClearAllDiscount.Image"), System.Drawing.Image)
        Me.cmdClearAllDiscount.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdClearAllDiscount.Location = New System.Drawing.Point(785, 526)
        Me.cmdClearAllDiscount.Name = "cmdClearAllDiscount"
        Me.cmdClearAllDiscount.Size = New System.Drawing.Size(157, 66)
        Me.cmdClearAllDiscount.TabIndex = 29
        Me.cmdClearAllDiscount.Text = "ล้างส่วนลดทั้งหมด"
        Me.cmdClearAllDiscount.UseVisualStyleBackColor = False
        '
        'pnlFastDiscountButton
        '
        Me.pnlFastDiscountButton.BackColor = System.Drawing.Color.Transparent
        Me.pnlFastDiscountButton.Controls.Add(Me.cmdFastDiscount20)
        Me.pnlFastDiscountButton.Controls.Add(Me.cmdFastDiscount19)
        Me.pnlFastDiscountButton.Controls.Add(Me.cmdFastDiscount22)
        Me.pnlFastDiscountButton.Controls.Add(Me.cmdFastDiscount18)
        Me.pnlFastDiscountButton.Controls.Add(Me.cmdFastDiscount21)
        Me.pnlFastDiscountButton.Controls.Add(Me.cmdFastDiscount17)
        Me.pnlFastDiscountButton.Controls.Add(Me.cmdFastDiscount13)
        Me.pnlFastDiscountButton.Controls.Add(Me.cmdFastDiscount16)
        Me.pnlFastDiscountButton.Controls.Add(Me.cmdFastDiscount12)
        Me.pnlFastDiscountButton.Controls.Add(Me.cmdFastDiscount15)
        Me.pnlFastDiscountButton.Controls.Add(Me.cmdFastDiscount11)
        Me.pnlFastDiscountButton.Controls.Add(Me.cmdFastDiscount14)
        Me.pnlFastDiscountButton.Controls.Add(Me.cmdFastDiscount10)
        Me.pnlFastDiscountButton.Controls.Add(Me.cmdFastDiscount9)
        Me.pnlFastDiscountButton.Controls.Add(Me.cmdNextDiscount)
        Me.pnlFastDiscountButton.Controls.Add(Me.cmdFastDiscount5)
        Me.pnlFastDiscountButton.Controls.Add(Me.cmdFastDiscount8)
        Me.pnlFastDiscountButton.Controls.Add(Me.cmdFastDiscount4)
        Me.pnlFastDiscountButton.Controls.Add(Me.cmdFastDiscount7)
        Me.pnlFastDiscountButton.Controls.Add(Me.cmdFastDiscount3)
        Me.pnlFastDiscountButton.Controls.Add(Me.cmdFastDiscount6)
        Me.pnlFastDiscountButton.Controls.Add(Me.cmdFastDiscount2)
        Me.pnlFastDiscountButton.Controls.Add(Me.cmdPreviousDiscount)
        Me.pnlFastDiscountButton.Controls.Add(Me.cmdFastDiscount1)
        Me.pnlFastDiscountButton.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlFastDiscountButton.Location = New System.Drawing.Point(0, 67)
        Me.pnlFastDiscountButton.Name = "pnlFastDiscountButton"
        Me.pnlFastDiscountButton.Size = New System.Drawing.Size(951, 196)
        Me.pnlFastDiscountButton.TabIndex = 30
        '
        'cmdFastDiscount20
        '
        Me.cmdFastDiscount20.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdFastDiscount20.BackColor = System.Drawing.Color.Transparent
        Me.cmdFastDiscount20.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdFastDiscount20.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdFastDiscount20.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdFastDiscount20.ButtonColorB = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.cmdFastDiscount20.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdFastDiscount20.Location = New System.Drawing.Point(474, 130)
        Me.cmdFastDiscount20.Name = "cmdFastDiscount20"
        Me.cmdFastDiscount20.Size = New System.Drawing.Size(112, 64)
        Me.cmdFastDiscount20.TabIndex = 19
        Me.cmdFastDiscount20.UseVisualStyleBackColor = False
        '
        'cmdFastDiscount19
        '
        Me.cmdFastDiscount19.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdFastDiscount19.BackColor = System.Drawing.Color.Transparent
        Me.cmdFastDiscount19.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdFastDiscount19.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdFastDiscount19.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdFastDiscount19.ButtonColorB = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.cmdFastDiscount19.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdFastDiscount19.Location = New System.Drawing.Point(363, 130)
        Me.cmdFastDiscount19.Name = "cmdFastDiscount19"
        Me.cmdFastDiscount19.Size = New System.Drawing.Size(112, 64)
        Me.cmdFastDiscount19.TabIndex = 18
        Me.cmdFastDiscount19.UseVisualStyleBackColor = False
        '
        'cmdFastDiscount22
        '
        Me.cmdFastDiscount22.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdFastDiscount22.BackColor = System.Drawing.Color.Transparent
        Me.cmdFastDiscount22.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdFastDiscount22.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdFastDiscount22.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdFastDiscount22.ButtonColorB = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.cmdFastDiscount22.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdFastDiscount22.Location = New System.Drawing.Point(696, 130)
        Me.cmdFastDiscount22.Name = "cmdFastDiscount22"
        Me.cmdFastDiscount22.Size = New System.Drawing.Size(112, 64)
        Me.cmdFastDiscount22.TabIndex = 21
        Me.cmdFastDiscount22.UseVisualStyleBackColor = False
        '
        'cmdFastDiscount18
        '
        Me.cmdFastDiscount18.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdFastDiscount18.BackColor = System.Drawing.Color.Transparent
        Me.cmdFastDiscount18.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdFastDiscount18.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdFastDiscount18.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdFastDiscount18.ButtonColorB = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.cmdFastDiscount18.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdFastDiscount18.Location = New System.Drawing.Point(252, 130)
        Me.cmdFastDiscount18.Name = "cmdFastDiscount18"
        Me.cmdFastDiscount18.Size = New System.Drawing.Size(112, 64)
        Me.cmdFastDiscount18.TabIndex = 17
        Me.cmdFastDiscount18.UseVisualStyleBackColor = False
        '
        'cmdFastDiscount21
        '
        Me.cmdFastDiscount21.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdFastDiscount21.BackColor = System.Drawing.Color.Transparent
        Me.cmdFastDiscount21.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdFastDiscount21.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdFastDiscount21.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdFastDiscount21.ButtonColorB = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.cmdFastDiscount21.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdFastDiscount21.Location = New System.Drawing.Point(585, 130)
        Me.cmdFastDiscount21.Name = "cmdFastDiscount21"
        Me.cmdFastDiscount21.Size = New System.Drawing.Size(112, 64)
        Me.cmdFastDiscount21.TabIndex = 20
        Me.cmdFastDiscount21.UseVisualStyleBackColor = False
        '
        'cmdFastDiscount17
        '
        Me.cmdFastDiscount17.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdFastDiscount17.BackColor = System.Drawing.Color.Transparent
        Me.cmdFastDiscount17.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdFastDiscount17.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdFastDiscount17.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdFastDiscount17.ButtonColorB = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.cmdFastDiscount17.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdFastDiscount17.Location = New System.Drawing.Point(141, 130)
        Me.cmdFastDiscount17.Name = "cmdFastDiscount17"
        Me.cmdFastDiscount17.Size = New System.Drawing.Size(112, 64)
        Me.cmdFastDiscount17.TabIndex = 16
        Me.cmdFastDiscount17.UseVisualStyleBackColor = False
        '
        'cmdFastDiscount13
        '
        Me.cmdFastDiscount13.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdFastDiscount13.BackColor = System.Drawing.Color.Transparent
        Me.cmdFastDiscount13.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdFastDiscount13.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdFastDiscount13.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdFastDiscount13.ButtonColorB = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.cmdFastDiscount13.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdFastDiscount13.Location = New System.Drawing.Point(474, 67)
        Me.cmdFastDiscount13.Name = "cmdFastDiscount13"
        Me.cmdFastDiscount13.Size = New System.Drawing.Size(112, 64)
        Me.cmdFastDiscount13.TabIndex = 12
        Me.cmdFastDiscount13.UseVisualStyleBackColor = False
        '
        'cmdFastDiscount16
        '
        Me.cmdFastDiscount16.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdFastDiscount16.BackColor = System.Drawing.Color.Transparent
        Me.cmdFastDiscount16.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdFastDiscount16.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdFastDiscount16.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdFastDiscount16.ButtonColorB = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.cmdFastDiscount16.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdFastDiscount16.Location = New System.Drawing.Point(807, 67)
        Me.cmdFastDiscount16.Name = "cmdFastDiscount16"
        Me.cmdFastDiscount16.Size = New System.Drawing.Size(112, 64)
        Me.cmdFastDiscount16.TabIndex = 15
        Me.cmdFastDiscount16.UseVisualStyleBackColor = False
        '
        'cmdFastDiscount12
        '
        Me.cmdFastDiscount12.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdFastDiscount12.BackColor = System.Drawing.Color.Transparent
        Me.cmdFastDiscount12.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdFastDiscount12.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdFastDiscount12.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdFastDiscount12.ButtonColorB = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.cmdFastDiscount12.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdFastDiscount12.Location = New System.Drawing.Point(363, 67)
        Me.cmdFastDiscount12.Name = "cmdFastDiscount12"
        Me.cmdFastDiscount12.Size = New System.Drawing.Size(112, 64)
        Me.cmdFastDiscount12.TabIndex = 11
        Me.cmdFastDiscount12.UseVisualStyleBackColor = False
        '
        'cmdFastDiscount15
        '
        Me.cmdFastDiscount15.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdFastDiscount15.BackColor = System.Drawing.Color.Transparent
        Me.cmdFastDiscount15.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdFastDiscount15.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdFastDiscount15.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdFastDiscount15.ButtonColorB = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.cmdFastDiscount15.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdFastDiscount15.Location = New System.Drawing.Point(696, 67)
        Me.cmdFastDiscount15.Name = "cmdFastDiscount15"
        Me.cmdFastDiscount15.Size = New System.Drawing.Size(112, 64)
        Me.cmdFastDiscount15.TabIndex = 14
        Me.cmdFastDiscount15.UseVisualStyleBackColor = False
        '
        'cmdFastDiscount11
        '
        Me.cmdFastDiscount11.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdFastDiscount11.BackColor = System.Drawing.Color.Transparent
        Me.cmdFastDiscount11.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdFastDiscount11.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdFastDiscount11.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdFastDiscount11.ButtonColorB = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.cmdFastDiscount11.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdFastDiscount11.Location = New System.Drawing.Point(252, 67)
        Me.cmdFastDiscount11.Name = "cmdFastDiscount11"
        Me.cmdFastDiscount11.Size = New System.Drawing.Size(112, 64)
        Me.cmdFastDiscount11.TabIndex = 10
        Me.cmdFastDiscount11.UseVisualStyleBackColor = False
        '
        'cmdFastDiscount14
        '
        Me.cmdFastDiscount14.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdFastDiscount14.BackColor = System.Drawing.Color.Transparent
        Me.cmdFastDiscount14.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdFastDiscount14.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdFastDiscount14.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdFastDiscount14.ButtonColorB = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.cmdFastDiscount14.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdFastDiscount14.Location = New System.Drawing.Point(585, 67)
        Me.cmdFastDiscount14.Name = "cmdFastDiscount14"
        Me.cmdFastDiscount14.Size = New System.Drawing.Size(112, 64)
        Me.cmdFastDiscount14.TabIndex = 13
        Me.cmdFastDiscount14.UseVisualStyleBackColor = False
        '
        'cmdFastDiscount10
        '
        Me.cmdFastDiscount10.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdFastDiscount10.BackColor = System.Drawing.Color.Transparent
        Me.cmdFastDiscount10.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdFastDiscount10.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdFastDiscount10.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdFastDiscount10.ButtonColorB = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.cmdFastDiscount10.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdFastDiscount10.Location = New System.Drawing.Point(141, 67)
        Me.cmdFastDiscount10.Name = "cmdFastDiscount10"
        Me.cmdFastDiscount10.Size = New System.Drawing.Size(112, 64)
        Me.cmdFastDiscount10.TabIndex = 9
        Me.cmdFastDiscount10.UseVisualStyleBackColor = False
        '
        'cmdFastDiscount9
        '
        Me.cmdFastDiscount9.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdFastDiscount9.BackColor = System.Drawing.Color.Transparent
        Me.cmdFastDiscount9.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdFastDiscount9.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdFastDiscount9.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdFastDiscount9.ButtonColorB = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.cmdFastDiscount9.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdFastDiscount9.Location = New System.Drawing.Point(30, 67)
        Me.cmdFastDiscount9.Name = "cmdFastDiscount9"
        Me.cmdFastDiscount9.Size = New System.Drawing.Size(112, 64)
        Me.cmdFastDiscount9.TabIndex = 8
        Me.cmdFastDiscount9.UseVisualStyleBackColor = False
        '
        'cmdNextDiscount
        '
        Me.cmdNextDiscount.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdNextDiscount.BackColor = System.Drawing.Color.Transparent
        Me.cmdNextDiscount.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdNextDiscount.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdNextDiscount.ButtonColorA = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.cmdNextDiscount.ButtonColorB = System.Drawing.Color.FromArgb(192, 192, 0)
        Me.cmdNextDiscount.Font = New System.Drawing.Font("Wingdings 3", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.cmdNextDiscount.ForeColor = System.Drawing.Color.Olive
        Me.cmdNextDiscount.Location = New System.Drawing.Point(807, 130)
        Me.cmdNextDiscount.Name = "cmdNextDiscount"
        Me.cmdNextDiscount.Size = New System.Drawing.Size(112, 64)
        Me.cmdNextDiscount.TabIndex = 22
        Me.cmdNextDiscount.Text = "â"
        Me.cmdNextDiscount.UseVisualStyleBackColor = False
        '
        'cmdFastDiscount5
        '
        Me.cmdFastDiscount5.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdFastDiscount5.BackColor = System.Drawing.Color.Transparent
        Me.cmdFastDiscount5.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdFastDiscount5.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdFastDiscount5.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdFastDiscount5.ButtonColorB = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.cmdFastDiscount5.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdFastDiscount5.Location = New System.Drawing.Point(474, 4)
        Me.cmdFastDiscount5.Name = "cmdFastDiscount5"
        Me.cmdFastDiscount5.Size = New System.Drawing.Size(112, 64)
        Me.cmdFastDiscount5.TabIndex = 4
        Me.cmdFastDiscount5.UseVisualStyleBackColor = False
        '
        'cmdFastDiscount8
        '
        Me.cmdFastDiscount8.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdFastDiscount8.BackColor = System.Drawing.Color.Transparent
        Me.cmdFastDiscount8.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdFastDiscount8.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdFastDiscount8.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdFastDiscount8.ButtonColorB = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.cmdFastDiscount8.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdFastDiscount8.Location = New System.Drawing.Point(807, 4)
        Me.cmdFastDiscount8.Name = "cmdFastDiscount8"
        Me.cmdFastDiscount8.Size = New System.Drawing.Size(112, 64)
        Me.cmdFastDiscount8.TabIndex = 7
        Me.cmdFastDiscount8.UseVisualStyleBackColor = False
        '
        'cmdFastDiscount4
        '
        Me.cmdFastDiscount4.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdFastDiscount4.BackColor = System.Drawing.Color.Transparent
        Me.cmdFastDiscount4.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdFastDiscount4.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdFastDiscount4.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdFastDiscount4.ButtonColorB = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdFastDiscount4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdFastDiscount4.Location = New System.Drawing.Point(363, 4)
        Me.cmdFastDiscount4.Name = "cmdFastDiscount4"
        Me.cmdFastDiscount4.Size = New System.Drawing.Size(112, 64)
        Me.cmdFastDiscount4.TabIndex = 3
        Me.cmdFastDiscount4.UseVisualStyleBackColor = False
        '
        'cmdFastDiscount7
        '
        Me.cmdFastDiscount7.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdFastDiscount7.BackColor = System.Drawing.Color.Transparent
        Me.cmdFastDiscount7.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdFastDiscount7.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdFastDiscount7.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdFastDiscount7.ButtonColorB = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.cmdFastDiscount7.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdFastDiscount7.Location = New System.Drawing.Point(696, 4)
        Me.cmdFastDiscount7.Name = "cmdFastDiscount7"
        Me.cmdFastDiscount7.Size = New System.Drawing.Size(112, 64)
        Me.cmdFastDiscount7.TabIndex = 6
        Me.cmdFastDiscount7.UseVisualStyleBackColor = False
        '
        'cmdFastDiscount3
        '
        Me.cmdFastDiscount3.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdFastDiscount3.BackColor = System.Drawing.Color.Transparent
        Me.cmdFastDiscount3.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdFastDiscount3.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdFastDiscount3.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdFastDiscount3.ButtonColorB = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.cmdFastDiscount3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdFastDiscount3.Location = New System.Drawing.Point(252, 4)
        Me.cmdFastDiscount3.Name = "cmdFastDiscount3"
        Me.cmdFastDiscount3.Size = New System.Drawing.Size(112, 64)
        Me.cmdFastDiscount3.TabIndex = 2
        Me.cmdFastDiscount3.UseVisualStyleBackColor = False
        '
        'cmdFastDiscount6
        '
        Me.cmdFastDiscount6.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdFastDiscount6.BackColor = System.Drawing.Color.Transparent
        Me.cmdFastDiscount6.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdFastDiscount6.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdFastDiscount6.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdFastDiscount6.ButtonColorB = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.cmdFastDiscount6.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdFastDiscount6.Location = New System.Drawing.Point(585, 4)
        Me.cmdFastDiscount6.Name = "cmdFastDiscount6"
        Me.cmdFastDiscount6.Size = New System.Drawing.Size(112, 64)
        Me.cmdFastDiscount6.TabIndex = 5
        Me.cmdFastDiscount6.UseVisualStyleBackColor = False
        '
        'cmdFastDiscount2
        '
        Me.cmdFastDiscount2.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdFastDiscount2.BackColor = System.Drawing.Color.Transparent
        Me.cmdFastDiscount2.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdFastDiscount2.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdFastDiscount2.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdFastDiscount2.ButtonColorB = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.cmdFastDiscount2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdFastDiscount2.Location = New System.Drawing.Point(141, 4)
        Me.cmdFastDiscount2.Name = "cmdFastDiscount2"
        Me.cmdFastDiscount2.Size = New System.Drawing.Size(112, 64)
        Me.cmdFastDiscount2.TabIndex = 1
        Me.cmdFastDiscount2.UseVisualStyleBackColor = False
        '
        'cmdPreviousDiscount
        '
        Me.cmdPreviousDiscount.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdPreviousDiscount.BackColor = System.Drawing.Color.Transparent
        Me.cmdPreviousDiscount.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdPreviousDiscount.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdPreviousDiscount.ButtonColorA = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.cmdPreviousDiscount.ButtonColorB = System.Drawing.Color.FromArgb(192, 192, 0)
        Me.cmdPreviousDiscount.Enabled = False
        Me.cmdPreviousDiscount.Font = New System.Drawing.Font("Wingdings 3", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.cmdPreviousDiscount.ForeColor = System.Drawing.Color.Olive
        Me.cmdPreviousDiscount.Location = New System.Drawing.Point(30, 130)
        Me.cmdPreviousDiscount.Name = "cmdPreviousDiscount"
        Me.cmdPreviousDiscount.Size = New System.Drawing.Size(112, 64)
        Me.cmdPreviousDiscount.TabIndex = 23
        Me.cmdPreviousDiscount.Text = "á"
        Me.cmdPreviousDiscount.UseVisualStyleBackColor = False
        '
        'cmdFastDiscount1
        '
        Me.cmdFastDiscount1.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdFastDiscount1.BackColor = System.Drawing.Color.Transparent
        Me.cmdFastDiscount1.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdFastDiscount1.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdFastDiscount1.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdFastDiscount1.ButtonColorB = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.cmdFastDiscount1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdFastDiscount1.Location = New System.Drawing.Point(30, 4)
        Me.cmdFastDiscount1.Name = "cmdFastDiscount1"
        Me.cmdFastDiscount1.Size = New System.Drawing.Size(112, 64)
        Me.cmdFastDiscount1.TabIndex = 0
        Me.cmdFastDiscount1.UseVisualStyleBackColor = False
        '
        'chkCalculateServiceCharge
        '
        Me.chkCalculateServiceCharge.AutoSize = True
        Me.chkCalculateServiceCharge.BackColor = System.Drawing.Color.Transparent
        Me.chkCalculateServiceCharge.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkCalculateServiceCharge.ForeColor = System.Drawing.Color.Navy
        Me.chkCalculateServiceCharge.Location = New System.Drawing.Point(774, 367)
        Me.chkCalculateServiceCharge.Name = "chkCalculateServiceCharge"
        Me.chkCalculateServiceCharge.Size = New System.Drawing.Size(147, 20)
        Me.chkCalculateServiceCharge.TabIndex = 60
        Me.chkCalculateServiceCharge.Text = "คิด Service Charge"
        Me.chkCalculateServiceCharge.UseVisualStyleBackColor = False
        '
        'chkSkipCalculateExcludeVAT
        '
        Me.chkSkipCalculateExcludeVAT.AutoSize = True
        Me.chkSkipCalculateExcludeVAT.BackColor = System.Drawing.Color.Transparent
        Me.chkSkipCalculateExcludeVAT.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSkipCalculateExcludeVAT.ForeColor = System.Drawing.Color.Navy
        Me.chkSkipCalculateExcludeVAT.Location = New System.Drawing.Point(774, 406)
        Me.chkSkipCalculateExcludeVAT.Name = "chkSkipCalculateExcludeVAT"
        Me.chkSkipCalculateExcludeVAT.Size = New System.Drawing.Size(112, 20)
        Me.chkSkipCalculateExcludeVAT.TabIndex = 61
        Me.chkSkipCalculateExcludeVAT.Text = "คิด VAT สินค้า"
        Me.chkSkipCalculateExcludeVAT.UseVisualStyleBackColor = False
        '
        'frmFastDiscount
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(951, 622)
        Me.Controls.Add(Me.chkSkipCalculateExcludeVAT)
        Me.Controls.Add(Me.chkCalculateServiceCharge)
        Me.Controls.Add(Me.pnlFastDiscountButton)
        Me.Controls.Add(Me.cmdClearAllDiscount)
        Me.Controls.Add(Me.chkSkipPriceDiscount)
        Me.Controls.Add(Me.chkSkipMemberDiscount)
        Me.Controls.Add(Me.pnlHeader)
        Me.Controls.Add(Me.grbOrderDetail)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFastDiscount"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ส่วนลดสินค้า"
        Me.grbOrderDetail.ResumeLayout(False)
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        CType(Me.picHeader, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlFastDiscountButton.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents lvwDisplayOrderDetail As System.Windows.Forms.ListView
    Friend WithEvents chdOrder As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdProductName As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdProductAmount As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdTotalPrice As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdCurrentDiscountPrice As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdSalePrice As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblTotal As System.Windows.Forms.Label
    Friend WithEvents grbOrderDetail As System.Windows.Forms.GroupBox
    Friend WithEvents pnlHeader As ExtendedDotNET.Controls.Panels.Panel
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents chkSkipMemberDiscount As System.Windows.Forms.CheckBox
    Friend WithEvents chkSkipPriceDiscount As System.Windows.Forms.CheckBox
    Friend WithEvents lblSalePrice As System.Windows.Forms.Label
    Friend WithEvents cmdClearAllDiscount As MyXPButton.MyXPButton
    Friend WithEvents pnlFastDiscountButton As System.Windows.Forms.Panel
    Friend WithEvents cmdFastDiscount20 As MyXPButton.MyXPButton
    Friend WithEvents cmdFastDiscount19 As MyXPButton.MyXPButton
    Friend WithEvents cmdFastDiscount22 As MyXPButton.MyXPButton
    Friend WithEvents cmdFastDiscount18 As MyXPButton.MyXPButton
    Friend WithEvents cmdFastDiscount21 As MyXPButton.MyXPButton
    Friend WithEvents cmdFastDiscount17 As MyXPButton.MyXPButton
    Friend WithEvents cmdFastDiscount13 As MyXPButton.MyXPButton
    Friend WithEvents cmdFastDiscount16 As MyXPButton.MyXPButton
    Friend WithEvents cmdFastDiscount12 As MyXPButton.MyXPButton
    Friend WithEvents cmdFastDiscount15 As MyXPButton.MyXPButton
    Friend WithEvents cmdFastDiscount11 As MyXPButton.MyXPButton
    Friend WithEvents cmdFastDiscount14 As MyXPButton.MyXPButton
    Friend WithEvents cmdFastDiscount10 As MyXPButton.MyXPButton
    Friend WithEvents cmdFastDiscount9 As MyXPButton.MyXPButton
    Friend WithEvents cmdNextDiscount As MyXPButton.MyXPButton
    Friend WithEvents cmdFastDiscount5 As MyXPButton.MyXPButton
    Friend WithEvents cmdFastDiscount8 As MyXPButton.MyXPButton
    Friend WithEvents cmdFastDiscount4 As MyXPButton.MyXPButton
    Friend WithEvents cmdFastDiscount7 As MyXPButton.MyXPButton
    Friend WithEvents cmdFastDiscount3 As MyXPButton.MyXPButton
    Friend WithEvents cmdFastDiscount6 As MyXPButton.MyXPButton
    Friend WithEvents cmdFastDiscount2 As MyXPButton.MyXPButton
    Friend WithEvents cmdPreviousDiscount As MyXPButton.MyXPButton
    Friend WithEvents cmdFastDiscount1 As MyXPButton.MyXPButton
    Friend WithEvents cmdCancel As MyXPButton.MyXPButton
    Friend WithEvents chkCalculateServiceCharge As System.Windows.Forms.CheckBox
    Friend WithEvents chkSkipCalculateExcludeVAT As System.Windows.Forms.CheckBox
    Friend WithEvents picHeader As System.Windows.Forms.PictureBox
End Class
