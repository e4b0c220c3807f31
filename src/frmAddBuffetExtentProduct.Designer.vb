Partial Class frmAddBuffetExtentProduct
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlHeader As ExtendedDotNET.Controls.Panels.Panel
    Friend WithEvents picHeader As System.Windows.Forms.PictureBox
    Friend WithEvents lbHeader As System.Windows.Forms.Label
    Friend WithEvents xcmdSubmitBuffetExtentOrder As MyXPButton.MyXPButton
    Friend WithEvents xcmdCancel As MyXPButton.MyXPButton
    Friend WithEvents xptExtentProduct As XPTable.Models.Table
    Friend WithEvents cmlExtentProduct As XPTable.Models.ColumnModel
    Friend WithEvents tmlExtentProduct As XPTable.Models.TableModel
    Friend WithEvents txtColNo As XPTable.Models.TextColumn
    Friend WithEvents txtColExtentName As XPTable.Models.TextColumn
    Friend WithEvents txtColExtentAmount As XPTable.Models.TextColumn
    Friend WithEvents lblDiffTime As System.Windows.Forms.Label
    Friend WithEvents txtDiffTime As System.Windows.Forms.TextBox
    Friend WithEvents lblBeginTime As System.Windows.Forms.Label
    Friend WithEvents txtBeginTime As System.Windows.Forms.TextBox
    Friend WithEvents lblTransactionName As System.Windows.Forms.Label
    Friend WithEvents txtColBuffetName As XPTable.Models.TextColumn
    Friend WithEvents txtTransactionName As System.Windows.Forms.TextBox
    Friend WithEvents lblEndTime As System.Windows.Forms.Label
    Friend WithEvents txtEndTime As System.Windows.Forms.TextBox
    Friend WithEvents lblBuffetTime As System.Windows.Forms.Label
    Friend WithEvents txtBuffetTime As System.Windows.Forms.TextBox
    Friend WithEvents txtColExtentPricePerUnit As XPTable.Models.TextColumn
    Friend WithEvents txtColExtentTotalPrice As XPTable.Models.TextColumn
    Friend WithEvents lblTotalPrice As System.Windows.Forms.Label
    Friend WithEvents txtTotalPrice As System.Windows.Forms.TextBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAddBuffetExtentProduct))
        Me.pnlHeader = New ExtendedDotNET.Controls.Panels.Panel
        Me.picHeader = New System.Windows.Forms.PictureBox
        Me.lbHeader = New System.Windows.Forms.Label
        Me.xcmdSubmitBuffetExtentOrder = New MyXPButton.MyXPButton
        Me.xcmdCancel = New MyXPButton.MyXPButton
        Me.xptExtentProduct = New XPTable.Models.Table
        Me.cmlExtentProduct = New XPTable.Models.ColumnModel
        Me.txtColNo = New XPTable.Models.TextColumn
        Me.txtColBuffetName = New XPTable.Models.TextColumn
        Me.txtColExtentName = New XPTable.Models.TextColumn
        Me.txtColExtentAmount = New XPTable.Models.TextColumn
        Me.txtColExtentPricePerUnit = New XPTable.Models.TextColumn
        Me.txtColExtentTotalPrice = New XPTable.Models.TextColumn
        Me.tmlExtentProduct = New XPTable.Models.TableModel
        Me.lblDiffTime = New System.Windows.Forms.Label
        Me.txtDiffTime = New System.Windows.Forms.TextBox
        Me.lblBeginTime = New System.Windows.Forms.Label
        Me.txtBeginTime = New System.Windows.Forms.TextBox
        Me.lblTransactionName = New System.Windows.Forms.Label
        Me.txtTransactionName = New System.Windows.Forms.TextBox
        Me.lblEndTime = New System.Windows.Forms.Label
        Me.txtEndTime = New System.Windows.Forms.TextBox
        Me.lblBuffetTime = New System.Windows.Forms.Label
        Me.txtBuffetTime = New System.Windows.Forms.TextBox
        Me.lblTotalPrice = New System.Windows.Forms.Label
        Me.txtTotalPrice = New System.Windows.Forms.TextBox
        Me.pnlHeader.SuspendLayout()
        CType(Me.picHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xptExtentProduct, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.pnlHeader.Size = New System.Drawing.Size(777, 67)
        Me.pnlHeader.Style = ExtendedDotNET.Controls.BorderStyle.Style2
        Me.pnlHeader.TabIndex = 44
        Me.pnlHeader.TextAntialias = True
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
        Me.lbHeader.Size = New System.Drawing.Size(213, 38)
        Me.lbHeader.TabIndex = 3
        Me.lbHeader.Text = "คำนวณค่านั่งเกินเวลา"
        '
        'xcmdSubmitBuffetExtentOrder
        '
        Me.xcmdSubmitBuffetExtentOrder.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdSubmitBuffetExtentOrder.BackColor = System.Drawing.Color.Transparent
        Me.xcmdSubmitBuffetExtentOrder.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdSubmitBuffetExtentOrder.BtnStyle = MyXPButton.emunType.XPStyle.Blue
        Me.xcmdSubmitBuffetExtentOrder.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdSubmitBuffetExtentOrder.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xcmdSubmitBuffetExtentOrder.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdSubmitBuffetExtentOrder.ForeColor = System.Drawing.Color.Navy
        Me.xcmdSubmitBuffetExtentOrder.Image = CType(resources.GetObject("xcmdSubmitBuffetExtentOrder.Image"), System.Drawing.Image)
        Me.xcmdSubmitBuffetExtentOrder.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdSubmitBuffetExtentOrder.Location = New System.Drawing.Point(166, 509)
        Me.xcmdSubmitBuffetExtentOrder.Name = "xcmdSubmitBuffetExtentOrder"
        Me.xcmdSubmitBuffetExtentOrder.Size = New System.Drawing.Size(157, 54)
        Me.xcmdSubmitBuffetExtentOrder.TabIndex = 48
        Me.xcmdSubmitBuffetExtentOrder.Text = "OK"
        Me.xcmdSubmitBuffetExtentOrder.UseVisualStyleBackColor = False
        '
        'xcmdCancel
        '
        Me.xcmdCancel.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdCancel.BackColor = System.Drawing.Color.Transparent
        Me.xcmdCancel.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdCancel.BtnStyle = MyXPButton.emunType.XPStyle.Red
        Me.xcmdCancel.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdCancel.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.xcmdCancel.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdCancel.ForeColor = System.Drawing.Color.Maroon
        Me.xcmdCancel.Image = CType(resources.GetObject("xcmdCancel.Image"), System.Drawing.Image)
        Me.xcmdCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdCancel.Location = New System.Drawing.Point(454, 509)
        Me.xcmdCancel.Name = "xcmdCancel"
        Me.xcmdCancel.Size = New System.Drawing.Size(157, 54)
        Me.xcmdCancel.TabIndex = 49
        Me.xcmdCancel.Text = "Cancel"
        Me.xcmdCancel.UseVisualStyleBackColor = False
        '
        'xptExtentProduct
        '
        Me.xptExtentProduct.AlternatingRowColor = System.Drawing.Color.AliceBlue
        Me.xptExtentProduct.ColumnModel = Me.cmlExtentProduct
        Me.xptExtentProduct.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xptExtentProduct.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.xptExtentProduct.FullRowSelect = True
        Me.xptExtentProduct.GridColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.xptExtentProduct.GridLines = XPTable.Models.GridLines.Both
        Me.xptExtentProduct.GridLineStyle = XPTable.Models.GridLineStyle.Dash
        Me.xptExtentProduct.HeaderFont = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xptExtentProduct.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.xptExtentProduct.Location = New System.Drawing.Point(10, 198)
        Me.xptExtentProduct.Name = "xptExtentProduct"
        Me.xptExtentProduct.NoItemsText = ""
        Me.xptExtentProduct.Size = New System.Drawing.Size(757, 238)
        Me.xptExtentProduct.TabIndex = 109
        Me.xptExtentProduct.TableModel = Me.tmlExtentProduct
        Me.xptExtentProduct.Text = "table1"
        '
        'cmlExtentProduct
        '
        Me.cmlExtentProduct.Columns.AddRange(New XPTable.Models.Column() {Me.txtColNo, Me.txtColBuffetName, Me.txtColExtentName, Me.txtColExtentAmount, Me.txtColExtentPricePerUnit, Me.txtColExtentTotalPrice})
        Me.cmlExtentProduct.HeaderHeight = 30
        '
        'txtColNo
        '
        Me.txtColNo.Editable = False
        Me.txtColNo.Text = ""
        Me.txtColNo.Width = 30
        '
        'txtColBuffetName
        '
        Me.txtColBuffetName.Text = "รายการ"
        Me.txtColBuffetName.Width = 195
        '
        'txtColExtentName
        '
        Me.txtColExtentName.Editable = False
        Me.txtColExtentName.Text = "ค่าที่นั่งเกิน"
        Me.txtColExtentName.Width = 195
        '
        'txtColExtentAmount
        '
        Me.txtColExtentAmount.Alignment = XPTable.Models.ColumnAlignment.Center
        Me.txtColExtentAmount.Editable = False
        Me.txtColExtentAmount.Text = "จำนวน"
        Me.txtColExtentAmount.Width = 85
        '
        'txtColExtentPricePerUnit
        '
        Me.txtColExtentPricePerUnit.Alignment = XPTable.Models.ColumnAlignment.Right
        Me.txtColExtentPricePerUnit.Text = "ราคา/ หน่วย"
        Me.txtColExtentPricePerUnit.Width = 110
        '
        'txtColExtentTotalPrice
        '
        Me.txtColExtentTotalPrice.Alignment = XPTable.Models.ColumnAlignment.Right
        Me.txtColExtentTotalPrice.Text = "ราคารวม"
        Me.txtColExtentTotalPrice.Width = 110
        '
        'tmlExtentProduct
        '
        Me.tmlExtentProduct.RowHeight = 36
        '
        'lblDiffTime
        '
        Me.lblDiffTime.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblDiffTime.ForeColor = System.Drawing.Color.Navy
        Me.lblDiffTime.Location = New System.Drawing.Point(25, 160)
        Me.lblDiffTime.Name = "lblDiffTime"
        Me.lblDiffTime.Size = New System.Drawing.Size(109, 24)
        Me.lblDiffTime.TabIndex = 113
        Me.lblDiffTime.Text = "เวลาที่เกิน"
        '
        'txtDiffTime
        '
        Me.txtDiffTime.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtDiffTime.Location = New System.Drawing.Point(140, 157)
        Me.txtDiffTime.Name = "txtDiffTime"
        Me.txtDiffTime.ReadOnly = True
        Me.txtDiffTime.Size = New System.Drawing.Size(74, 26)
        Me.txtDiffTime.TabIndex = 111
        Me.txtDiffTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblBeginTime
        '
        Me.lblBeginTime.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblBeginTime.ForeColor = System.Drawing.Color.Navy
        Me.lblBeginTime.Location = New System.Drawing.Point(17, 118)
        Me.lblBeginTime.Name = "lblBeginTime"
        Me.lblBeginTime.Size = New System.Drawing.Size(117, 24)
        Me.lblBeginTime.TabIndex = 112
        Me.lblBeginTime.Text = "เวลาเริ่มต้น"
        '
        'txtBeginTime
        '
        Me.txtBeginTime.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtBeginTime.Location = New System.Drawing.Point(138, 118)
        Me.txtBeginTime.Name = "txtBeginTime"
        Me.txtBeginTime.ReadOnly = True
        Me.txtBeginTime.Size = New System.Drawing.Size(74, 26)
        Me.txtBeginTime.TabIndex = 110
        '
        'lblTransactionName
        '
        Me.lblTransactionName.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblTransactionName.ForeColor = System.Drawing.Color.Navy
        Me.lblTransactionName.Location = New System.Drawing.Point(17, 80)
        Me.lblTransactionName.Name = "lblTransactionName"
        Me.lblTransactionName.Size = New System.Drawing.Size(117, 24)
        Me.lblTransactionName.TabIndex = 115
        Me.lblTransactionName.Text = "ชื่อโต๊ะ"
        '
        'txtTransactionName
        '
        Me.txtTransactionName.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtTransactionName.Location = New System.Drawing.Point(138, 78)
        Me.txtTransactionName.Name = "txtTransactionName"
        Me.txtTransactionName.ReadOnly = True
        Me.txtTransactionName.Size = New System.Drawing.Size(601, 26)
        Me.txtTransactionName.TabIndex = 114
        '
        'lblEndTime
        '
        Me.lblEndTime.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblEndTime.ForeColor = System.Drawing.Color.Navy
        Me.lblEndTime.Location = New System.Drawing.Point(236, 118)
        Me.lblEndTime.Name = "lblEndTime"
        Me.lblEndTime.Size = New System.Drawing.Size(111, 24)
        Me.lblEndTime.TabIndex = 117
        Me.lblEndTime.Text = "เวลาสิ้นสุด"
        '
        'txtEndTime
        '
        Me.txtEndTime.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtEndTime.Location = New System.Drawing.Point(357, 118)
        Me.txtEndTime.Name = "txtEndTime"
        Me.txtEndTime.ReadOnly = True
        Me.txtEndTime.Size = New System.Drawing.Size(74, 26)
        Me.txtEndTime.TabIndex = 116
        '
        'lblBuffetTime
        '
        Me.lblBuffetTime.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblBuffetTime.ForeColor = System.Drawing.Color.Navy
        Me.lblBuffetTime.Location = New System.Drawing.Point(451, 118)
        Me.lblBuffetTime.Name = "lblBuffetTime"
        Me.lblBuffetTime.Size = New System.Drawing.Size(124, 24)
        Me.lblBuffetTime.TabIndex = 119
        Me.lblBuffetTime.Text = "Buffet Time"
        '
        'txtBuffetTime
        '
        Me.txtBuffetTime.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtBuffetTime.Location = New System.Drawing.Point(592, 118)
        Me.txtBuffetTime.Name = "txtBuffetTime"
        Me.txtBuffetTime.ReadOnly = True
        Me.txtBuffetTime.Size = New System.Drawing.Size(74, 26)
        Me.txtBuffetTime.TabIndex = 118
        Me.txtBuffetTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblTotalPrice
        '
        Me.lblTotalPrice.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblTotalPrice.ForeColor = System.Drawing.Color.Navy
        Me.lblTotalPrice.Location = New System.Drawing.Point(478, 451)
        Me.lblTotalPrice.Name = "lblTotalPrice"
        Me.lblTotalPrice.Size = New System.Drawing.Size(97, 24)
        Me.lblTotalPrice.TabIndex = 121
        Me.lblTotalPrice.Text = "ราคารวม"
        '
        'txtTotalPrice
        '
        Me.txtTotalPrice.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtTotalPrice.Location = New System.Drawing.Point(604, 451)
        Me.txtTotalPrice.Name = "txtTotalPrice"
        Me.txtTotalPrice.ReadOnly = True
        Me.txtTotalPrice.Size = New System.Drawing.Size(135, 26)
        Me.txtTotalPrice.TabIndex = 120
        Me.txtTotalPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'frmAddBuffetExtentProduct
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(777, 584)
        Me.Controls.Add(Me.lblTotalPrice)
        Me.Controls.Add(Me.txtTotalPrice)
        Me.Controls.Add(Me.lblBuffetTime)
        Me.Controls.Add(Me.txtBuffetTime)
        Me.Controls.Add(Me.lblEndTime)
        Me.Controls.Add(Me.txtEndTime)
        Me.Controls.Add(Me.lblTransactionName)
        Me.Controls.Add(Me.txtTransactionName)
        Me.Controls.Add(Me.lblDiffTime)
        Me.Controls.Add(Me.txtDiffTime)
        Me.Controls.Add(Me.lblBeginTime)
        Me.Controls.Add(Me.txtBeginTime)
        Me.Controls.Add(Me.xcmdSubmitBuffetExtentOrder)
        Me.Controls.Add(Me.xcmdCancel)
        Me.Controls.Add(Me.pnlHeader)
        Me.Controls.Add(Me.xptExtentProduct)
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAddBuffetExtentProduct"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "คำนวณค่านั่งเกินเวลา"
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        CType(Me.picHeader, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xptExtentProduct, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
