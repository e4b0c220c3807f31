Partial Class frmOtherDiscount
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblTotal As System.Windows.Forms.Label
    Friend WithEvents xptDisplayOrderDetail As XPTable.Models.Table
    Friend WithEvents cmlOtherDiscount As XPTable.Models.ColumnModel
    Friend WithEvents txtColOrderNo As XPTable.Models.TextColumn
    Friend WithEvents txtColEachProductDiscount As XPTable.Models.TextColumn
    Friend WithEvents txtColProductAmount As XPTable.Models.TextColumn
    Friend WithEvents txtColTotalPrice As XPTable.Models.TextColumn
    Friend WithEvents txtColCurrentDiscount As XPTable.Models.TextColumn
    Friend WithEvents txtColProductName As XPTable.Models.TextColumn
    Friend WithEvents txtColOtherDiscount As XPTable.Models.TextColumn
    Friend WithEvents txtColSalePrice As XPTable.Models.TextColumn
    Friend WithEvents txtColMinimuPrice As XPTable.Models.TextColumn
    Friend WithEvents txtColOrderID As XPTable.Models.TextColumn
    Friend WithEvents txtColDiscountPercentOrAmount As XPTable.Models.TextColumn
    Friend WithEvents pnlHeader As ExtendedDotNET.Controls.Panels.Panel
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents lblDiscountNote As System.Windows.Forms.Label
    Friend WithEvents cmdClearDiscount As MyXPButton.MyXPButton
    Friend WithEvents cmdEachProductOtherDiscount As MyXPButton.MyXPButton
    Friend WithEvents lblOtherAmountBaht As System.Windows.Forms.Label
    Friend WithEvents cmdKeyPadPoint As MyXPButton.MyXPButton
    Friend WithEvents cmdColEachProductDiscount As XPTable.Models.ButtonColumn
    Friend WithEvents lblOtherPercent As System.Windows.Forms.Label
    Friend WithEvents txtOtherAmountDiscount As System.Windows.Forms.TextBox
    Friend WithEvents txtOtherPercentDiscount As System.Windows.Forms.TextBox
    Friend WithEvents cmdOtherAmountDiscount As MyXPButton.MyXPButton
    Friend WithEvents cmdOtherPercentDiscount As MyXPButton.MyXPButton
    Friend WithEvents cmdAddOtherDiscount As MyXPButton.MyXPButton
    Friend WithEvents cmdCancel As MyXPButton.MyXPButton
    Friend WithEvents picHeader As System.Windows.Forms.PictureBox
    Friend WithEvents lblSalePrice As System.Windows.Forms.Label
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
    Friend WithEvents tmlOtherDiscount As XPTable.Models.TableModel
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmOtherDiscount))
    Me.lblTotal = New System.Windows.Forms.Label()
    Me.xptDisplayOrderDetail = New XPTable.Models.Table()
    Me.cmlOtherDiscount = New XPTable.Models.ColumnModel()
    Me.txtColOrderNo = New XPTable.Models.TextColumn()
    Me.txtColProductName = New XPTable.Models.TextColumn()
    Me.txtColProductAmount = New XPTable.Models.TextColumn()
    Me.txtColTotalPrice = New XPTable.Models.TextColumn()
    Me.txtColCurrentDiscount = New XPTable.Models.TextColumn()
    Me.txtColEachProductDiscount = New XPTable.Models.TextColumn()
    Me.cmdColEachProductDiscount = New XPTable.Models.ButtonColumn()
    Me.txtColOtherDiscount = New XPTable.Models.TextColumn()
    Me.txtColSalePrice = New XPTable.Models.TextColumn()
    Me.txtColMinimuPrice = New XPTable.Models.TextColumn()
    Me.txtColOrderID = New XPTable.Models.TextColumn()
    Me.txtColDiscountPercentOrAmount = New XPTable.Models.TextColumn()
    Me.tmlOtherDiscount = New XPTable.Models.TableModel()
    Me.pnlHeader = New ExtendedDotNET.Controls.Panels.Panel()
    Me.picHeader = New System.Windows.Forms.PictureBox()
    Me.cmdCancel = New MyXPButton.MyXPButton()
    Me.lblHeader = New System.Windows.Forms.Label()
    Me.lblDiscountNote = New System.Windows.Forms.Label()
    Me.cmdClearDiscount = New MyXPButton.MyXPButton()
    Me.cmdEachProductOtherDiscount = New MyXPButton.MyXPButton()
    Me.lblOtherAmountBaht = New System.Windows.Forms.Label()
    Me.lblOtherPercent = New System.Windows.Forms.Label()
    Me.txtOtherAmountDiscount = New System.Windows.Forms.TextBox()
    Me.txtOtherPercentDiscount = New System.Windows.Forms.TextBox()
    Me.cmdOtherAmountDiscount = New MyXPButton.MyXPButton()
    Me.cmdOtherPercentDiscount = New MyXPButton.MyXPButton()
    Me.cmdAddOtherDiscount = New MyXPButton.MyXPButton()
    Me.lblSalePrice = New System.Windows.Forms.Label()
    Me.pnlKeyPad = New System.Windows.Forms.Panel()
    Me.cmdKeyPadPoint = New MyXPButton.MyXPButton()
    Me.cmdKeyPadSeven = New MyXPButton.MyXPButton()
    Me.cmdKeyPadClear = New MyXPButton.MyXPButton()
    Me.cmdKeyPadSix = New MyXPButton.MyXPButton()
    Me.cmdKeyPadBack = New MyXPButton.MyXPButton()
    Me.cmdKeyPadEight = New MyXPButton.MyXPButton()
    Me.cmdKeyPadZero = New MyXPButton.MyXPButton()
    Me.cmdKeyPadOne = New MyXPButton.MyXPButton()
    Me.cmdKeyPadFive = New MyXPButton.MyXPButton()
    Me.cmdKeyPadNine = New MyXPButton.MyXPButton()
    Me.cmdKeyPadThree = New MyXPButton.MyXPButton()
    Me.cmdKeyPadTwo = New MyXPButton.MyXPButton()
    Me.cmdKeyPadFour = New MyXPButton.MyXPButton()
    CType(Me.xptDisplayOrderDetail, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.pnlHeader.SuspendLayout()
    CType(Me.picHeader, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.pnlKeyPad.SuspendLayout()
    Me.SuspendLayout()
    '
    'lblTotal
    '
    Me.lblTotal.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
    Me.lblTotal.ForeColor = System.Drawing.Color.Navy
    Me.lblTotal.Location = New System.Drawing.Point(620, 617)
    Me.lblTotal.Name = "lblTotal"
    Me.lblTotal.Size = New System.Drawing.Size(168, 24)
    Me.lblTotal.TabIndex = 11
    Me.lblTotal.Text = "ราคารวมทั้งหมด"
    '
    'xptDisplayOrderDetail
    '
    Me.xptDisplayOrderDetail.ColumnModel = Me.cmlOtherDiscount
    Me.xptDisplayOrderDetail.EditStartAction = XPTable.Editors.EditStartAction.CustomKey
    Me.xptDisplayOrderDetail.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
    Me.xptDisplayOrderDetail.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.xptDisplayOrderDetail.GridLines = XPTable.Models.GridLines.Both
    Me.xptDisplayOrderDetail.HeaderFont = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
    Me.xptDisplayOrderDetail.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
    Me.xptDisplayOrderDetail.Location = New System.Drawing.Point(4, 239)
    Me.xptDisplayOrderDetail.Name = "xptDisplayOrderDetail"
    Me.xptDisplayOrderDetail.NoItemsText = ""
    Me.xptDisplayOrderDetail.Size = New System.Drawing.Size(986, 365)
    Me.xptDisplayOrderDetail.TabIndex = 7
    Me.xptDisplayOrderDetail.TableModel = Me.tmlOtherDiscount
    Me.xptDisplayOrderDetail.Text = "OtherDiscount"
    '
    'cmlOtherDiscount
    '
    Me.cmlOtherDiscount.Columns.AddRange(New XPTable.Models.Column() {Me.txtColOrderNo, Me.txtColProductName, Me.txtColProductAmount, Me.txtColTotalPrice, Me.txtColCurrentDiscount, Me.txtColEachProductDiscount, Me.cmdColEachProductDiscount, Me.txtColOtherDiscount, Me.txtColSalePrice, Me.txtColMinimuPrice, Me.txtColOrderID, Me.txtColDiscountPercentOrAmount})
    '
    'txtColOrderNo
    '
    Me.txtColOrderNo.Editable = False
    Me.txtColOrderNo.Width = 20
    '
    'txtColProductName
    '
    Me.txtColProductName.Editable = False
    Me.txtColProductName.Text = "รายการ"
    Me.txtColProductName.Width = 320
    '
    'txtColProductAmount
    '
    Me.txtColProductAmount.Alignment = XPTable.Models.ColumnAlignment.Right
    Me.txtColProductAmount.Editable = False
    Me.txtColProductAmount.Text = "จำนวน"
    Me.txtColProductAmount.Width = 70
    '
    'txtColTotalPrice
    '
    Me.txtColTotalPrice.Alignment = XPTable.Models.ColumnAlignment.Right
    Me.txtColTotalPrice.Editable = False
    Me.txtColTotalPrice.Text = "ราคารวม"
    Me.txtColTotalPrice.Width = 90
    '
    'txtColCurrentDiscount
    '
    Me.txtColCurrentDiscount.Alignment = XPTable.Models.ColumnAlignment.Right
    Me.txtColCurrentDiscount.Editable = False
    Me.txtColCurrentDiscount.Text = "ส่วนลดต่างๆ"
    Me.txtColCurrentDiscount.Width = 100
    '
    'txtColEachProductDiscount
    '
    Me.txtColEachProductDiscount.Alignment = XPTable.Models.ColumnAlignment.Right
    Me.txtColEachProductDiscount.Editable = False
    Me.txtColEachProductDiscount.Text = "ส่วนลดตัว ๆ"
    Me.txtColEachProductDiscount.Width = 95
    '
    'cmdColEachProductDiscount
    '
    Me.cmdColEachProductDiscount.Text = ""
    Me.cmdColEachProductDiscount.Width = 65
    '
    'txtColOtherDiscount
    '
    Me.txtColOtherDiscount.Alignment = XPTable.Models.ColumnAlignment.Right
    Me.txtColOtherDiscount.Editable = False
    Me.txtColOtherDiscount.Text = "ส่วนลดพิเศษ"
    Me.txtColOtherDiscount.Width = 100
    '
    'txtColSalePrice
    '
    Me.txtColSalePrice.Alignment = XPTable.Models.ColumnAlignment.Right
    Me.txtColSalePrice.Editable = False
    Me.txtColSalePrice.Text = "ราคาขายจริง"
    Me.txtColSalePrice.Width = 100
    '
    'txtColMinimuPrice
    '
    Me.txtColMinimuPrice.Text = ""
    Me.txtColMinimuPrice.Visible = False
    '
    'txtColOrderID
    '
    Me.txtColOrderID.Text = ""
    Me.txtColOrderID.Visible = False
    '
    'txtColDiscountPercentOrAmount
    '
    Me.txtColDiscountPercentOrAmount.Visible = False
    '
    'tmlOtherDiscount
    '
    Me.tmlOtherDiscount.RowHeight = 25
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
    Me.pnlHeader.Size = New System.Drawing.Size(994, 67)
    Me.pnlHeader.Style = ExtendedDotNET.Controls.BorderStyle.OfficeXP
    Me.pnlHeader.TabIndex = 0
    Me.pnlHeader.TextAntialias = True
    '
    'picHeader
    '
    Me.picHeader.BackColor = System.Drawing.Color.Transparent
    Me.picHeader.Image = CType(resources.GetObject("picHeader.Image"), System.Drawing.Image)
    Me.picHeader.Location = New System.Drawing.Point(15, 12)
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
    Me.cmdCancel.BtnStyle = MyXPButton.emunType.XPStyle.Mac_Style
    Me.cmdCancel.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
    Me.cmdCancel.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
    Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
    Me.cmdCancel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdCancel.ForeColor = System.Drawing.Color.Maroon
    Me.cmdCancel.Location = New System.Drawing.Point(882, 12)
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
    Me.lblHeader.Size = New System.Drawing.Size(132, 38)
    Me.lblHeader.TabIndex = 3
    Me.lblHeader.Text = "ส่วนลดอื่น ๆ"
    '
    'lblDiscountNote
    '
    Me.lblDiscountNote.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
    Me.lblDiscountNote.ForeColor = System.Drawing.Color.Red
    Me.lblDiscountNote.Location = New System.Drawing.Point(17, 617)
    Me.lblDiscountNote.Name = "lblDiscountNote"
    Me.lblDiscountNote.Size = New System.Drawing.Size(307, 24)
    Me.lblDiscountNote.TabIndex = 16
    Me.lblDiscountNote.Text = "สินค้าที่มีสีแดง คือ สินค้าที่ไม่อนุญาตให้ลดราคาได้"
    '
    'cmdClearDiscount
    '
    Me.cmdClearDiscount.AdjustImageLocation = New System.Drawing.Point(0, 0)
    Me.cmdClearDiscount.BackColor = System.Drawing.Color.Transparent
    Me.cmdClearDiscount.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
    Me.cmdClearDiscount.BtnStyle = MyXPButton.emunType.XPStyle.OfficeXP
    Me.cmdClearDiscount.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
    Me.cmdClearDiscount.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.cmdClearDiscount.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdClearDiscount.ForeColor = System.Drawing.Color.Navy
    Me.cmdClearDiscount.Image = CType(resources.GetObject("cmdClearDiscount.Image"), System.Drawing.Image)
    Me.cmdClearDiscount.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.cmdClearDiscount.Location = New System.Drawing.Point(801, 166)
    Me.cmdClearDiscount.Name = "cmdClearDiscount"
    Me.cmdClearDiscount.Size = New System.Drawing.Size(181, 65)
    Me.cmdClearDiscount.TabIndex = 97
    Me.cmdClearDiscount.Text = "ล้างส่วนลดพิเศษ"
    Me.cmdClearDiscount.UseVisualStyleBackColor = False
    '
    'cmdEachProductOtherDiscount
    '
    Me.cmdEachProductOtherDiscount.AdjustImageLocation = New System.Drawing.Point(0, 0)
    Me.cmdEachProductOtherDiscount.BackColor = System.Drawing.Color.Transparent
    Me.cmdEachProductOtherDiscount.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
    Me.cmdEachProductOtherDiscount.BtnStyle = MyXPButton.emunType.XPStyle.OfficeXP
    Me.cmdEachProductOtherDiscount.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
    Me.cmdEachProductOtherDiscount.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
    Me.cmdEachProductOtherDiscount.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdEachProductOtherDiscount.ForeColor = System.Drawing.Color.Navy
    Me.cmdEachProductOtherDiscount.Image = CType(resources.GetObject("cmdEachProductOtherDiscount.Image"), System.Drawing.Image)
    Me.cmdEachProductOtherDiscount.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.cmdEachProductOtherDiscount.Location = New System.Drawing.Point(15, 177)
    Me.cmdEachProductOtherDiscount.Name = "cmdEachProductOtherDiscount"
    Me.cmdEachProductOtherDiscount.Size = New System.Drawing.Size(309, 46)
    Me.cmdEachProductOtherDiscount.TabIndex = 96
    Me.cmdEachProductOtherDiscount.Text = "เลือกลดสินค้าแต่ละรายการ"
    Me.cmdEachProductOtherDiscount.UseVisualStyleBackColor = False
    '
    'lblOtherAmountBaht
    '
    Me.lblOtherAmountBaht.AutoSize = True
    Me.lblOtherAmountBaht.BackColor = System.Drawing.Color.Transparent
    Me.lblOtherAmountBaht.Font = New System.Drawing.Font("Browallia New", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
    Me.lblOtherAmountBaht.ForeColor = System.Drawing.Color.Navy
    Me.lblOtherAmountBaht.Location = New System.Drawing.Point(278, 130)
    Me.lblOtherAmountBaht.Name = "lblOtherAmountBaht"
    Me.lblOtherAmountBaht.Size = New System.Drawing.Size(56, 38)
    Me.lblOtherAmountBaht.TabIndex = 94
    Me.lblOtherAmountBaht.Text = "บาท"
    '
    'lblOtherPercent
    '
    Me.lblOtherPercent.AutoSize = True
    Me.lblOtherPercent.BackColor = System.Drawing.Color.Transparent
    Me.lblOtherPercent.Font = New System.Drawing.Font("Browallia New", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
    Me.lblOtherPercent.ForeColor = System.Drawing.Color.Navy
    Me.lblOtherPercent.Location = New System.Drawing.Point(278, 78)
    Me.lblOtherPercent.Name = "lblOtherPercent"
    Me.lblOtherPercent.Size = New System.Drawing.Size(34, 38)
    Me.lblOtherPercent.TabIndex = 95
    Me.lblOtherPercent.Text = "%"
    '
    'txtOtherAmountDiscount
    '
    Me.txtOtherAmountDiscount.Enabled = False
    Me.txtOtherAmountDiscount.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
    Me.txtOtherAmountDiscount.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.txtOtherAmountDiscount.Location = New System.Drawing.Point(160, 133)
    Me.txtOtherAmountDiscount.MaxLength = 20
    Me.txtOtherAmountDiscount.Name = "txtOtherAmountDiscount"
    Me.txtOtherAmountDiscount.Size = New System.Drawing.Size(112, 30)
    Me.txtOtherAmountDiscount.TabIndex = 92
    Me.txtOtherAmountDiscount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'txtOtherPercentDiscount
    '
    Me.txtOtherPercentDiscount.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
    Me.txtOtherPercentDiscount.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.txtOtherPercentDiscount.Location = New System.Drawing.Point(160, 81)
    Me.txtOtherPercentDiscount.MaxLength = 3
    Me.txtOtherPercentDiscount.Name = "txtOtherPercentDiscount"
    Me.txtOtherPercentDiscount.Size = New System.Drawing.Size(112, 30)
    Me.txtOtherPercentDiscount.TabIndex = 93
    Me.txtOtherPercentDiscount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
    '
    'cmdOtherAmountDiscount
    '
    Me.cmdOtherAmountDiscount.AdjustImageLocation = New System.Drawing.Point(0, 0)
    Me.cmdOtherAmountDiscount.BackColor = System.Drawing.Color.Transparent
    Me.cmdOtherAmountDiscount.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
    Me.cmdOtherAmountDiscount.BtnStyle = MyXPButton.emunType.XPStyle.OfficeXP
    Me.cmdOtherAmountDiscount.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
    Me.cmdOtherAmountDiscount.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
    Me.cmdOtherAmountDiscount.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdOtherAmountDiscount.ForeColor = System.Drawing.Color.Navy
    Me.cmdOtherAmountDiscount.Image = CType(resources.GetObject("cmdOtherAmountDiscount.Image"), System.Drawing.Image)
    Me.cmdOtherAmountDiscount.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.cmdOtherAmountDiscount.Location = New System.Drawing.Point(15, 125)
    Me.cmdOtherAmountDiscount.Name = "cmdOtherAmountDiscount"
    Me.cmdOtherAmountDiscount.Size = New System.Drawing.Size(139, 46)
    Me.cmdOtherAmountDiscount.TabIndex = 90
    Me.cmdOtherAmountDiscount.Text = "ลดเป็นราคา"
    Me.cmdOtherAmountDiscount.UseVisualStyleBackColor = False
    '
    'cmdOtherPercentDiscount
    '
    Me.cmdOtherPercentDiscount.AdjustImageLocation = New System.Drawing.Point(0, 0)
    Me.cmdOtherPercentDiscount.BackColor = System.Drawing.Color.Transparent
    Me.cmdOtherPercentDiscount.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
    Me.cmdOtherPercentDiscount.BtnStyle = MyXPButton.emunType.XPStyle.OfficeXP
    Me.cmdOtherPercentDiscount.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
    Me.cmdOtherPercentDiscount.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
    Me.cmdOtherPercentDiscount.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdOtherPercentDiscount.ForeColor = System.Drawing.Color.Navy
    Me.cmdOtherPercentDiscount.Image = CType(resources.GetObject("cmdOtherPercentDiscount.Image"), System.Drawing.Image)
    Me.cmdOtherPercentDiscount.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.cmdOtherPercentDiscount.Location = New System.Drawing.Point(15, 73)
    Me.cmdOtherPercentDiscount.Name = "cmdOtherPercentDiscount"
    Me.cmdOtherPercentDiscount.Size = New System.Drawing.Size(139, 46)
    Me.cmdOtherPercentDiscount.TabIndex = 91
    Me.cmdOtherPercentDiscount.Text = "ลดเป็น %"
    Me.cmdOtherPercentDiscount.UseVisualStyleBackColor = False
    '
    'cmdAddOtherDiscount
    '
    Me.cmdAddOtherDiscount.AdjustImageLocation = New System.Drawing.Point(0, 0)
    Me.cmdAddOtherDiscount.BackColor = System.Drawing.Color.Transparent
    Me.cmdAddOtherDiscount.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
    Me.cmdAddOtherDiscount.BtnStyle = MyXPButton.emunType.XPStyle.OfficeXP
    Me.cmdAddOtherDiscount.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
    Me.cmdAddOtherDiscount.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.cmdAddOtherDiscount.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdAddOtherDiscount.ForeColor = System.Drawing.Color.Navy
    Me.cmdAddOtherDiscount.Image = CType(resources.GetObject("cmdAddOtherDiscount.Image"), System.Drawing.Image)
    Me.cmdAddOtherDiscount.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.cmdAddOtherDiscount.Location = New System.Drawing.Point(801, 73)
    Me.cmdAddOtherDiscount.Name = "cmdAddOtherDiscount"
    Me.cmdAddOtherDiscount.Size = New System.Drawing.Size(181, 90)
    Me.cmdAddOtherDiscount.TabIndex = 89
    Me.cmdAddOtherDiscount.Text = "คำนวณส่วนลด พิเศษ"
    Me.cmdAddOtherDiscount.UseVisualStyleBackColor = False
    '
    'lblSalePrice
    '
    Me.lblSalePrice.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.lblSalePrice.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
    Me.lblSalePrice.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
    Me.lblSalePrice.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
    Me.lblSalePrice.Location = New System.Drawing.Point(794, 617)
    Me.lblSalePrice.Name = "lblSalePrice"
    Me.lblSalePrice.Size = New System.Drawing.Size(173, 30)
    Me.lblSalePrice.TabIndex = 99
    Me.lblSalePrice.Text = "0.00"
    Me.lblSalePrice.TextAlign = System.Drawing.ContentAlignment.MiddleRight
    '
    'pnlKeyPad
    '
    Me.pnlKeyPad.Controls.Add(Me.cmdKeyPadPoint)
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
    Me.pnlKeyPad.Location = New System.Drawing.Point(340, 73)
    Me.pnlKeyPad.Name = "pnlKeyPad"
    Me.pnlKeyPad.Size = New System.Drawing.Size(251, 150)
    Me.pnlKeyPad.TabIndex = 100
    '
    'cmdKeyPadPoint
    '
    Me.cmdKeyPadPoint.AdjustImageLocation = New System.Drawing.Point(0, 0)
    Me.cmdKeyPadPoint.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
    Me.cmdKeyPadPoint.BtnStyle = MyXPButton.emunType.XPStyle.OfficeXP
    Me.cmdKeyPadPoint.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
    Me.cmdKeyPadPoint.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
    Me.cmdKeyPadPoint.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdKeyPadPoint.ForeColor = System.Drawing.Color.Black
    Me.cmdKeyPadPoint.Location = New System.Drawing.Point(194, 97)
    Me.cmdKeyPadPoint.Name = "cmdKeyPadPoint"
    Me.cmdKeyPadPoint.Size = New System.Drawing.Size(48, 48)
    Me.cmdKeyPadPoint.TabIndex = 12
    Me.cmdKeyPadPoint.Text = "."
    Me.cmdKeyPadPoint.UseVisualStyleBackColor = True
    '
    'cmdKeyPadSeven
    '
    Me.cmdKeyPadSeven.AdjustImageLocation = New System.Drawing.Point(0, 0)
    Me.cmdKeyPadSeven.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
    Me.cmdKeyPadSeven.BtnStyle = MyXPButton.emunType.XPStyle.OfficeXP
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
    Me.cmdKeyPadClear.BtnStyle = MyXPButton.emunType.XPStyle.OfficeXP
    Me.cmdKeyPadClear.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
    Me.cmdKeyPadClear.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
    Me.cmdKeyPadClear.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdKeyPadClear.ForeColor = System.Drawing.Color.Black
    Me.cmdKeyPadClear.Location = New System.Drawing.Point(147, 3)
    Me.cmdKeyPadClear.Name = "cmdKeyPadClear"
    Me.cmdKeyPadClear.Size = New System.Drawing.Size(95, 48)
    Me.cmdKeyPadClear.TabIndex = 11
    Me.cmdKeyPadClear.Text = "C"
    Me.cmdKeyPadClear.UseVisualStyleBackColor = True
    '
    'cmdKeyPadSix
    '
    Me.cmdKeyPadSix.AdjustImageLocation = New System.Drawing.Point(0, 0)
    Me.cmdKeyPadSix.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
    Me.cmdKeyPadSix.BtnStyle = MyXPButton.emunType.XPStyle.OfficeXP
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
    Me.cmdKeyPadBack.BtnStyle = MyXPButton.emunType.XPStyle.OfficeXP
    Me.cmdKeyPadBack.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
    Me.cmdKeyPadBack.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
    Me.cmdKeyPadBack.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.cmdKeyPadBack.ForeColor = System.Drawing.Color.Black
    Me.cmdKeyPadBack.Location = New System.Drawing.Point(147, 50)
    Me.cmdKeyPadBack.Name = "cmdKeyPadBack"
    Me.cmdKeyPadBack.Size = New System.Drawing.Size(95, 48)
    Me.cmdKeyPadBack.TabIndex = 10
    Me.cmdKeyPadBack.Text = "<<"
    Me.cmdKeyPadBack.UseVisualStyleBackColor = True
    '
    'cmdKeyPadEight
    '
    Me.cmdKeyPadEight.AdjustImageLocation = New System.Drawing.Point(0, 0)
    Me.cmdKeyPadEight.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
    Me.cmdKeyPadEight.BtnStyle = MyXPButton.emunType.XPStyle.OfficeXP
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
    Me.cmdKeyPadZero.BtnStyle = MyXPButton.emunType.XPStyle.OfficeXP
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
    Me.cmdKeyPadOne.BtnStyle = MyXPButton.emunType.XPStyle.OfficeXP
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
    Me.cmdKeyPadFive.BtnStyle = MyXPButton.emunType.XPStyle.OfficeXP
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
    Me.cmdKeyPadNine.BtnStyle = MyXPButton.emunType.XPStyle.OfficeXP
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
    Me.cmdKeyPadThree.BtnStyle = MyXPButton.emunType.XPStyle.OfficeXP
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
    Me.cmdKeyPadTwo.BtnStyle = MyXPButton.emunType.XPStyle.OfficeXP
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
    Me.cmdKeyPadFour.BtnStyle = MyXPButton.emunType.XPStyle.OfficeXP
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
    'frmOtherDiscount
    '
    Me.AutoScaleBaseSize = New System.Drawing.Size(7, 19)
    Me.BackColor = System.Drawing.Color.Lavender
    Me.ClientSize = New System.Drawing.Size(994, 655)
    Me.Controls.Add(Me.pnlKeyPad)
    Me.Controls.Add(Me.lblSalePrice)
    Me.Controls.Add(Me.cmdClearDiscount)
    Me.Controls.Add(Me.cmdEachProductOtherDiscount)
    Me.Controls.Add(Me.lblOtherAmountBaht)
    Me.Controls.Add(Me.lblOtherPercent)
    Me.Controls.Add(Me.txtOtherAmountDiscount)
    Me.Controls.Add(Me.txtOtherPercentDiscount)
    Me.Controls.Add(Me.cmdOtherAmountDiscount)
    Me.Controls.Add(Me.cmdOtherPercentDiscount)
    Me.Controls.Add(Me.cmdAddOtherDiscount)
    Me.Controls.Add(Me.lblDiscountNote)
    Me.Controls.Add(Me.pnlHeader)
    Me.Controls.Add(Me.xptDisplayOrderDetail)
    Me.Controls.Add(Me.lblTotal)
    Me.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Name = "frmOtherDiscount"
    Me.ShowInTaskbar = False
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "ส่วนลดอื่น ๆ"
    CType(Me.xptDisplayOrderDetail, System.ComponentModel.ISupportInitialize).EndInit()
    Me.pnlHeader.ResumeLayout(False)
    Me.pnlHeader.PerformLayout()
    CType(Me.picHeader, System.ComponentModel.ISupportInitialize).EndInit()
    Me.pnlKeyPad.ResumeLayout(False)
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
End Class
