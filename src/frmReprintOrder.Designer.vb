Imports MyXPButton
Partial Class frmReprintOrder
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

    Friend WithEvents pnlHeader As ExtendedDotNET.Controls.Panels.Panel
    Friend WithEvents picHeader As System.Windows.Forms.PictureBox
    Friend WithEvents lbHeader As System.Windows.Forms.Label
    Friend WithEvents xcmdMoveOrderAllBack As MyXPButton.MyXPButton
    Friend WithEvents xcmdReprintAllOrder As MyXPButton.MyXPButton
    Friend WithEvents lblPrintedOrder As System.Windows.Forms.Label
    Friend WithEvents xcmdOk As MyXPButton.MyXPButton
    Friend WithEvents xcmdCancel As MyXPButton.MyXPButton
    Friend WithEvents xptPrintedOrderDetail As XPTable.Models.Table
    Friend WithEvents cmlPrintedOrder As XPTable.Models.ColumnModel
    Friend WithEvents tmlPrintedOrder As XPTable.Models.TableModel
    Friend WithEvents cmlReprintOrder As XPTable.Models.ColumnModel
    Friend WithEvents tmlReprintOrder As XPTable.Models.TableModel
    Friend WithEvents xptReprintOrderDetail As XPTable.Models.Table
    Friend WithEvents txtColFromNo As XPTable.Models.TextColumn
    Friend WithEvents txtColMoveFromOrderName As XPTable.Models.TextColumn
    Friend WithEvents cmdColMoveOrderFrom As XPTable.Models.ButtonColumn
    Friend WithEvents txtColMoveFromOrderAmount As XPTable.Models.TextColumn
    Friend WithEvents txtColTo As XPTable.Models.TextColumn
    Friend WithEvents txtColMoveToOrderName As XPTable.Models.TextColumn
    Friend WithEvents txtColMoveToOrderAmount As XPTable.Models.TextColumn
    Friend WithEvents cmdColMoveOrderTo As XPTable.Models.ButtonColumn
    Friend WithEvents lblReprintOrder As System.Windows.Forms.Label
    Friend WithEvents xcmdReprintJobOrderSummaryPrice As MyXPButton.MyXPButton
    Friend WithEvents xcmdReprintCloseTransactionOrder As MyXPButton.MyXPButton
    Friend WithEvents MyXPButton1 As MyXPButton.MyXPButton

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReprintOrder))
        Me.pnlHeader = New ExtendedDotNET.Controls.Panels.Panel()
        Me.MyXPButton1 = New MyXPButton.MyXPButton()
        Me.picHeader = New System.Windows.Forms.PictureBox()
        Me.lbHeader = New System.Windows.Forms.Label()
        Me.xcmdOk = New MyXPButton.MyXPButton()
        Me.xcmdCancel = New MyXPButton.MyXPButton()
        Me.xcmdMoveOrderAllBack = New MyXPButton.MyXPButton()
        Me.xcmdReprintAllOrder = New MyXPButton.MyXPButton()
        Me.lblPrintedOrder = New System.Windows.Forms.Label()
        Me.xptPrintedOrderDetail = New XPTable.Models.Table()
        Me.cmlPrintedOrder = New XPTable.Models.ColumnModel()
        Me.txtColFromNo = New XPTable.Models.TextColumn()
        Me.txtColMoveFromOrderName = New XPTable.Models.TextColumn()
        Me.txtColMoveFromOrderAmount = New XPTable.Models.TextColumn()
        Me.cmdColMoveOrderFrom = New XPTable.Models.ButtonColumn()
        Me.tmlPrintedOrder = New XPTable.Models.TableModel()
        Me.cmlReprintOrder = New XPTable.Models.ColumnModel()
        Me.cmdColMoveOrderTo = New XPTable.Models.ButtonColumn()
        Me.txtColTo = New XPTable.Models.TextColumn()
        Me.txtColMoveToOrderName = New XPTable.Models.TextColumn()
        Me.txtColMoveToOrderAmount = New XPTable.Models.TextColumn()
        Me.tmlReprintOrder = New XPTable.Models.TableModel()
        Me.xptReprintOrderDetail = New XPTable.Models.Table()
        Me.lblReprintOrder = New System.Windows.Forms.Label()
        Me.xcmdReprintJobOrderSummaryPrice = New MyXPButton.MyXPButton()
        Me.xcmdReprintCloseTransactionOrder = New MyXPButton.MyXPButton()
        Me.pnlHeader.SuspendLayout()
        CType(Me.picHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xptPrintedOrderDetail, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xptReprintOrderDetail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        Me.pnlHeader.Controls.Add(Me.MyXPButton1)
        Me.pnlHeader.Controls.Add(Me.picHeader)
        Me.pnlHeader.Controls.Add(Me.lbHeader)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Font = New System.Drawing.Font("Arial", 14.0!)
        Me.pnlHeader.GradientDirection = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
        Me.pnlHeader.GradientEnd = System.Drawing.Color.FromArgb(CType(CType(175, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlHeader.GradientStart = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlHeader.IconVisible = False
        Me.pnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.PanelIcon = Nothing
        Me.pnlHeader.Size = New System.Drawing.Size(948, 67)
        Me.pnlHeader.Style = ExtendedDotNET.Controls.BorderStyle.Style3D
        Me.pnlHeader.TabIndex = 44
        Me.pnlHeader.TextAntialias = True
        '
        'MyXPButton1
        '
        Me.MyXPButton1.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.MyXPButton1.BackColor = System.Drawing.Color.Transparent
        Me.MyXPButton1.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.MyXPButton1.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.MyXPButton1.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.MyXPButton1.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.MyXPButton1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MyXPButton1.ForeColor = System.Drawing.Color.Navy
        Me.MyXPButton1.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.MyXPButton1.Location = New System.Drawing.Point(337, 6)
        Me.MyXPButton1.Name = "MyXPButton1"
        Me.MyXPButton1.Size = New System.Drawing.Size(124, 54)
        Me.MyXPButton1.TabIndex = 114
        Me.MyXPButton1.Text = "Jump KDS"
        Me.MyXPButton1.UseVisualStyleBackColor = False
        Me.MyXPButton1.Visible = False
        '
        'picHeader
        '
        Me.picHeader.BackColor = System.Drawing.Color.Transparent
        Me.picHeader.Image = CType(resources.GetObject("picHeader.Image"), System.Drawing.Image)
        Me.picHeader.Location = New System.Drawing.Point(24, 8)
        Me.picHeader.Name = "picHeader"
        Me.picHeader.Size = New System.Drawing.Size(51, 50)
        Me.picHeader.TabIndex = 47
        Me.picHeader.TabStop = False
        '
        'lbHeader
        '
        Me.lbHeader.AutoSize = True
        Me.lbHeader.BackColor = System.Drawing.Color.Transparent
        Me.lbHeader.Font = New System.Drawing.Font("Browallia New", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lbHeader.ForeColor = System.Drawing.Color.Navy
        Me.lbHeader.Location = New System.Drawing.Point(100, 14)
        Me.lbHeader.Name = "lbHeader"
        Me.lbHeader.Size = New System.Drawing.Size(156, 38)
        Me.lbHeader.TabIndex = 3
        Me.lbHeader.Text = "พิมพ์รายการซ้ำ"
        '
        'xcmdOk
        '
        Me.xcmdOk.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdOk.BackColor = System.Drawing.Color.Transparent
        Me.xcmdOk.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdOk.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdOk.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdOk.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xcmdOk.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdOk.ForeColor = System.Drawing.Color.Navy
        Me.xcmdOk.Image = CType(resources.GetObject("xcmdOk.Image"), System.Drawing.Image)
        Me.xcmdOk.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdOk.Location = New System.Drawing.Point(319, 556)
        Me.xcmdOk.Name = "xcmdOk"
        Me.xcmdOk.Size = New System.Drawing.Size(157, 54)
        Me.xcmdOk.TabIndex = 48
        Me.xcmdOk.Text = "OK"
        Me.xcmdOk.UseVisualStyleBackColor = False
        '
        'xcmdCancel
        '
        Me.xcmdCancel.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdCancel.BackColor = System.Drawing.Color.Transparent
        Me.xcmdCancel.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdCancel.BtnStyle = MyXPButton.emunType.XPStyle.RedForcus
        Me.xcmdCancel.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdCancel.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.xcmdCancel.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdCancel.ForeColor = System.Drawing.Color.Maroon
        Me.xcmdCancel.Image = CType(resources.GetObject("xcmdCancel.Image"), System.Drawing.Image)
        Me.xcmdCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdCancel.Location = New System.Drawing.Point(526, 556)
        Me.xcmdCancel.Name = "xcmdCancel"
        Me.xcmdCancel.Size = New System.Drawing.Size(157, 54)
        Me.xcmdCancel.TabIndex = 49
        Me.xcmdCancel.Text = "Cancel"
        Me.xcmdCancel.UseVisualStyleBackColor = False
        '
        'xcmdMoveOrderAllBack
        '
        Me.xcmdMoveOrderAllBack.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdMoveOrderAllBack.BackColor = System.Drawing.Color.Transparent
        Me.xcmdMoveOrderAllBack.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdMoveOrderAllBack.BtnStyle = MyXPButton.emunType.XPStyle.VerWave
        Me.xcmdMoveOrderAllBack.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdMoveOrderAllBack.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdMoveOrderAllBack.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdMoveOrderAllBack.ForeColor = System.Drawing.Color.Navy
        Me.xcmdMoveOrderAllBack.Image = CType(resources.GetObject("xcmdMoveOrderAllBack.Image"), System.Drawing.Image)
        Me.xcmdMoveOrderAllBack.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.xcmdMoveOrderAllBack.Location = New System.Drawing.Point(434, 366)
        Me.xcmdMoveOrderAllBack.Name = "xcmdMoveOrderAllBack"
        Me.xcmdMoveOrderAllBack.Size = New System.Drawing.Size(84, 76)
        Me.xcmdMoveOrderAllBack.TabIndex = 104
        Me.xcmdMoveOrderAllBack.Text = "Move all"
        Me.xcmdMoveOrderAllBack.UseVisualStyleBackColor = False
        '
        'xcmdReprintAllOrder
        '
        Me.xcmdReprintAllOrder.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdReprintAllOrder.BackColor = System.Drawing.Color.Transparent
        Me.xcmdReprintAllOrder.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdReprintAllOrder.BtnStyle = MyXPButton.emunType.XPStyle.VerWave
        Me.xcmdReprintAllOrder.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdReprintAllOrder.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdReprintAllOrder.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdReprintAllOrder.ForeColor = System.Drawing.Color.Navy
        Me.xcmdReprintAllOrder.Image = CType(resources.GetObject("xcmdReprintAllOrder.Image"), System.Drawing.Image)
        Me.xcmdReprintAllOrder.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.xcmdReprintAllOrder.Location = New System.Drawing.Point(434, 199)
        Me.xcmdReprintAllOrder.Name = "xcmdReprintAllOrder"
        Me.xcmdReprintAllOrder.Size = New System.Drawing.Size(84, 76)
        Me.xcmdReprintAllOrder.TabIndex = 103
        Me.xcmdReprintAllOrder.Text = "Move all"
        Me.xcmdReprintAllOrder.UseVisualStyleBackColor = False
        '
        'lblPrintedOrder
        '
        Me.lblPrintedOrder.AutoSize = True
        Me.lblPrintedOrder.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblPrintedOrder.ForeColor = System.Drawing.Color.Navy
        Me.lblPrintedOrder.Location = New System.Drawing.Point(14, 80)
        Me.lblPrintedOrder.Name = "lblPrintedOrder"
        Me.lblPrintedOrder.Size = New System.Drawing.Size(167, 23)
        Me.lblPrintedOrder.TabIndex = 107
        Me.lblPrintedOrder.Text = "รายการที่พิมพ์แล้ว"
        '
        'xptPrintedOrderDetail
        '
        Me.xptPrintedOrderDetail.AlternatingRowColor = System.Drawing.Color.AliceBlue
        Me.xptPrintedOrderDetail.ColumnModel = Me.cmlPrintedOrder
        Me.xptPrintedOrderDetail.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xptPrintedOrderDetail.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.xptPrintedOrderDetail.FullRowSelect = True
        Me.xptPrintedOrderDetail.GridColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.xptPrintedOrderDetail.GridLines = XPTable.Models.GridLines.Both
        Me.xptPrintedOrderDetail.GridLineStyle = XPTable.Models.GridLineStyle.Dash
        Me.xptPrintedOrderDetail.HeaderFont = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xptPrintedOrderDetail.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.xptPrintedOrderDetail.Location = New System.Drawing.Point(18, 106)
        Me.xptPrintedOrderDetail.Name = "xptPrintedOrderDetail"
        Me.xptPrintedOrderDetail.NoItemsText = ""
        Me.xptPrintedOrderDetail.Size = New System.Drawing.Size(410, 427)
        Me.xptPrintedOrderDetail.TabIndex = 109
        Me.xptPrintedOrderDetail.TableModel = Me.tmlPrintedOrder
        Me.xptPrintedOrderDetail.Text = "table1"
        '
        'cmlPrintedOrder
        '
        Me.cmlPrintedOrder.Columns.AddRange(New XPTable.Models.Column() {Me.txtColFromNo, Me.txtColMoveFromOrderName, Me.txtColMoveFromOrderAmount, Me.cmdColMoveOrderFrom})
        Me.cmlPrintedOrder.HeaderHeight = 30
        '
        'txtColFromNo
        '
        Me.txtColFromNo.Editable = False
        Me.txtColFromNo.Text = "#"
        Me.txtColFromNo.Width = 30
        '
        'txtColMoveFromOrderName
        '
        Me.txtColMoveFromOrderName.Editable = False
        Me.txtColMoveFromOrderName.Text = "รายการ"
        Me.txtColMoveFromOrderName.Width = 200
        '
        'txtColMoveFromOrderAmount
        '
        Me.txtColMoveFromOrderAmount.Editable = False
        Me.txtColMoveFromOrderAmount.Text = "จำนวน"
        Me.txtColMoveFromOrderAmount.Width = 80
        '
        'cmdColMoveOrderFrom
        '
        Me.cmdColMoveOrderFrom.Text = "พิมพ์ซ้ำ"
        Me.cmdColMoveOrderFrom.Width = 70
        '
        'tmlPrintedOrder
        '
        Me.tmlPrintedOrder.RowHeight = 36
        '
        'cmlReprintOrder
        '
        Me.cmlReprintOrder.Columns.AddRange(New XPTable.Models.Column() {Me.cmdColMoveOrderTo, Me.txtColTo, Me.txtColMoveToOrderName, Me.txtColMoveToOrderAmount})
        Me.cmlReprintOrder.HeaderHeight = 30
        '
        'cmdColMoveOrderTo
        '
        Me.cmdColMoveOrderTo.Text = "ลบ"
        Me.cmdColMoveOrderTo.Width = 70
        '
        'txtColTo
        '
        Me.txtColTo.Editable = False
        Me.txtColTo.Text = "#"
        Me.txtColTo.Width = 30
        '
        'txtColMoveToOrderName
        '
        Me.txtColMoveToOrderName.Editable = False
        Me.txtColMoveToOrderName.Text = "รายการ"
        Me.txtColMoveToOrderName.Width = 200
        '
        'txtColMoveToOrderAmount
        '
        Me.txtColMoveToOrderAmount.Editable = False
        Me.txtColMoveToOrderAmount.Text = "จำนวน"
        Me.txtColMoveToOrderAmount.Width = 80
        '
        'tmlReprintOrder
        '
        Me.tmlReprintOrder.RowHeight = 36
        '
        'xptReprintOrderDetail
        '
        Me.xptReprintOrderDetail.AlternatingRowColor = System.Drawing.Color.AliceBlue
        Me.xptReprintOrderDetail.ColumnModel = Me.cmlReprintOrder
        Me.xptReprintOrderDetail.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xptReprintOrderDetail.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.xptReprintOrderDetail.FullRowSelect = True
        Me.xptReprintOrderDetail.GridColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.xptReprintOrderDetail.GridLines = XPTable.Models.GridLines.Both
        Me.xptReprintOrderDetail.GridLineStyle = XPTable.Models.GridLineStyle.Dash
        Me.xptReprintOrderDetail.HeaderFont = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xptReprintOrderDetail.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.xptReprintOrderDetail.Location = New System.Drawing.Point(524, 106)
        Me.xptReprintOrderDetail.Name = "xptReprintOrderDetail"
        Me.xptReprintOrderDetail.NoItemsText = ""
        Me.xptReprintOrderDetail.Size = New System.Drawing.Size(410, 427)
        Me.xptReprintOrderDetail.TabIndex = 110
        Me.xptReprintOrderDetail.TableModel = Me.tmlReprintOrder
        Me.xptReprintOrderDetail.Text = "table1"
        '
        'lblReprintOrder
        '
        Me.lblReprintOrder.AutoSize = True
        Me.lblReprintOrder.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblReprintOrder.ForeColor = System.Drawing.Color.Navy
        Me.lblReprintOrder.Location = New System.Drawing.Point(522, 80)
        Me.lblReprintOrder.Name = "lblReprintOrder"
        Me.lblReprintOrder.Size = New System.Drawing.Size(236, 23)
        Me.lblReprintOrder.TabIndex = 111
        Me.lblReprintOrder.Text = "รายการที่ต้องการพิมพ์ใหม่"
        '
        'xcmdReprintJobOrderSummaryPrice
        '
        Me.xcmdReprintJobOrderSummaryPrice.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdReprintJobOrderSummaryPrice.BackColor = System.Drawing.Color.Transparent
        Me.xcmdReprintJobOrderSummaryPrice.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdReprintJobOrderSummaryPrice.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdReprintJobOrderSummaryPrice.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdReprintJobOrderSummaryPrice.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xcmdReprintJobOrderSummaryPrice.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdReprintJobOrderSummaryPrice.ForeColor = System.Drawing.Color.Navy
        Me.xcmdReprintJobOrderSummaryPrice.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdReprintJobOrderSummaryPrice.Location = New System.Drawing.Point(18, 556)
        Me.xcmdReprintJobOrderSummaryPrice.Name = "xcmdReprintJobOrderSummaryPrice"
        Me.xcmdReprintJobOrderSummaryPrice.Size = New System.Drawing.Size(210, 54)
        Me.xcmdReprintJobOrderSummaryPrice.TabIndex = 112
        Me.xcmdReprintJobOrderSummaryPrice.Text = "พิมพ์ใบสรุปรายการซ้ำ"
        Me.xcmdReprintJobOrderSummaryPrice.UseVisualStyleBackColor = False
        '
        'xcmdReprintCloseTransactionOrder
        '
        Me.xcmdReprintCloseTransactionOrder.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdReprintCloseTransactionOrder.BackColor = System.Drawing.Color.Transparent
        Me.xcmdReprintCloseTransactionOrder.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdReprintCloseTransactionOrder.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdReprintCloseTransactionOrder.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdReprintCloseTransactionOrder.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xcmdReprintCloseTransactionOrder.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdReprintCloseTransactionOrder.ForeColor = System.Drawing.Color.Navy
        Me.xcmdReprintCloseTransactionOrder.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdReprintCloseTransactionOrder.Location = New System.Drawing.Point(724, 556)
        Me.xcmdReprintCloseTransactionOrder.Name = "xcmdReprintCloseTransactionOrder"
        Me.xcmdReprintCloseTransactionOrder.Size = New System.Drawing.Size(210, 54)
        Me.xcmdReprintCloseTransactionOrder.TabIndex = 113
        Me.xcmdReprintCloseTransactionOrder.Text = "พิมพ์รายการที่เก็บเงินไปแล้ว"
        Me.xcmdReprintCloseTransactionOrder.UseVisualStyleBackColor = False
        '
        'frmReprintOrder
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(948, 626)
        Me.Controls.Add(Me.xcmdReprintCloseTransactionOrder)
        Me.Controls.Add(Me.xcmdReprintJobOrderSummaryPrice)
        Me.Controls.Add(Me.lblReprintOrder)
        Me.Controls.Add(Me.xcmdOk)
        Me.Controls.Add(Me.xcmdCancel)
        Me.Controls.Add(Me.lblPrintedOrder)
        Me.Controls.Add(Me.xcmdMoveOrderAllBack)
        Me.Controls.Add(Me.xcmdReprintAllOrder)
        Me.Controls.Add(Me.pnlHeader)
        Me.Controls.Add(Me.xptReprintOrderDetail)
        Me.Controls.Add(Me.xptPrintedOrderDetail)
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReprintOrder"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "พิมพ์รายการสินค้าอีกครั้งหนึ่ง"
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        CType(Me.picHeader, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xptPrintedOrderDetail, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xptReprintOrderDetail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
