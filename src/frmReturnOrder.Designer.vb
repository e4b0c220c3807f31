Partial Friend Class frmReturnOrder
    Inherits System.Windows.Forms.Form

	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	Friend WithEvents grbOrderDetail As System.Windows.Forms.GroupBox
	Friend WithEvents pnlOrderDetail As System.Windows.Forms.Panel
	Friend WithEvents grbReturnOrder As System.Windows.Forms.GroupBox
	Friend WithEvents pnlHeader As ExtendedDotNET.Controls.Panels.Panel
    Friend WithEvents picCashIn As System.Windows.Forms.PictureBox
    Friend WithEvents cmdCancel As MyXPButton.MyXPButton
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents picCashOut As System.Windows.Forms.PictureBox
    Friend WithEvents xcmdUpdateReturnProduct As MyXPButton.MyXPButton
    Friend WithEvents txtOrderAmount As System.Windows.Forms.TextBox
    Friend WithEvents txtProductName As System.Windows.Forms.TextBox
    Friend WithEvents lblOrderAmount As System.Windows.Forms.Label
    Friend WithEvents lblProductName As System.Windows.Forms.Label
    Friend WithEvents xcmdSubmitReturnProduct As MyXPButton.MyXPButton
    Friend WithEvents xptDisplayReturnOrder As XPTable.Models.Table
    Friend WithEvents cmlReturnOrder As XPTable.Models.ColumnModel
    Friend WithEvents tmlReturnOrder As XPTable.Models.TableModel
    Friend WithEvents cmdNextReturnOrder As MyXPButton.MyXPButton
    Friend WithEvents cmdReturnOrder5 As MyXPButton.MyXPButton
    Friend WithEvents cmdReturnOrder10 As MyXPButton.MyXPButton
    Friend WithEvents cmdReturnOrder8 As MyXPButton.MyXPButton
    Friend WithEvents cmdReturnOrder4 As MyXPButton.MyXPButton
    Friend WithEvents cmdReturnOrder9 As MyXPButton.MyXPButton
    Friend WithEvents cmdReturnOrder7 As MyXPButton.MyXPButton
    Friend WithEvents cmdReturnOrder3 As MyXPButton.MyXPButton
    Friend WithEvents cmdReturnOrder6 As MyXPButton.MyXPButton
    Friend WithEvents cmdReturnOrder2 As MyXPButton.MyXPButton
    Friend WithEvents cmdPreviousReturnOrder As MyXPButton.MyXPButton
    Friend WithEvents cmdReturnOrder1 As MyXPButton.MyXPButton
    Friend WithEvents pnlNumberKeyPad As System.Windows.Forms.Panel
    Friend WithEvents cmdKeyPadSeven As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadBack As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadSix As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadClear As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadEight As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadZero As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadOne As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadFive As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadNine As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadThree As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadTwo As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadFour As MyXPButton.MyXPButton
    Friend WithEvents txtColReturnOrder As XPTable.Models.TextColumn
    Friend WithEvents txtColReturnAmount As XPTable.Models.TextColumn
    Friend WithEvents cmdColDelete As XPTable.Models.ButtonColumn
    Friend WithEvents txtColNo As XPTable.Models.TextColumn
    Friend WithEvents xcmdRemoveAllReturnProduct As MyXPButton.MyXPButton
    Friend WithEvents txtColLeftAmount As XPTable.Models.TextColumn
    Friend WithEvents txtReturnAmount As System.Windows.Forms.TextBox
    Friend WithEvents lblReturnAmount As System.Windows.Forms.Label
    Friend WithEvents cmdReturnProductDecreaseAmount As MyXPButton.MyXPButton
    Friend WithEvents cmdReturnProductIncreaseAmount As MyXPButton.MyXPButton
    Friend WithEvents chkPrintReturnOrder As System.Windows.Forms.CheckBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim myResources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReturnOrder))
        Me.grbOrderDetail = New System.Windows.Forms.GroupBox
        Me.xcmdUpdateReturnProduct = New MyXPButton.MyXPButton
        Me.cmdReturnProductDecreaseAmount = New MyXPButton.MyXPButton
        Me.cmdReturnProductIncreaseAmount = New MyXPButton.MyXPButton
        Me.txtReturnAmount = New System.Windows.Forms.TextBox
        Me.lblReturnAmount = New System.Windows.Forms.Label
        Me.pnlNumberKeyPad = New System.Windows.Forms.Panel
        Me.cmdKeyPadSeven = New MyXPButton.MyXPButton
        Me.cmdKeyPadBack = New MyXPButton.MyXPButton
        Me.cmdKeyPadSix = New MyXPButton.MyXPButton
        Me.cmdKeyPadClear = New MyXPButton.MyXPButton
        Me.cmdKeyPadEight = New MyXPButton.MyXPButton
        Me.cmdKeyPadZero = New MyXPButton.MyXPButton
        Me.cmdKeyPadOne = New MyXPButton.MyXPButton
        Me.cmdKeyPadFive = New MyXPButton.MyXPButton
        Me.cmdKeyPadNine = New MyXPButton.MyXPButton
        Me.cmdKeyPadThree = New MyXPButton.MyXPButton
        Me.cmdKeyPadTwo = New MyXPButton.MyXPButton
        Me.cmdKeyPadFour = New MyXPButton.MyXPButton
        Me.txtOrderAmount = New System.Windows.Forms.TextBox
        Me.txtProductName = New System.Windows.Forms.TextBox
        Me.lblOrderAmount = New System.Windows.Forms.Label
        Me.lblProductName = New System.Windows.Forms.Label
        Me.pnlOrderDetail = New System.Windows.Forms.Panel
        Me.cmdNextReturnOrder = New MyXPButton.MyXPButton
        Me.cmdReturnOrder5 = New MyXPButton.MyXPButton
        Me.cmdReturnOrder10 = New MyXPButton.MyXPButton
        Me.cmdReturnOrder8 = New MyXPButton.MyXPButton
        Me.cmdReturnOrder4 = New MyXPButton.MyXPButton
        Me.cmdReturnOrder9 = New MyXPButton.MyXPButton
        Me.cmdReturnOrder7 = New MyXPButton.MyXPButton
        Me.cmdReturnOrder3 = New MyXPButton.MyXPButton
        Me.cmdReturnOrder6 = New MyXPButton.MyXPButton
        Me.cmdReturnOrder2 = New MyXPButton.MyXPButton
        Me.cmdPreviousReturnOrder = New MyXPButton.MyXPButton
        Me.cmdReturnOrder1 = New MyXPButton.MyXPButton
        Me.grbReturnOrder = New System.Windows.Forms.GroupBox
        Me.xcmdRemoveAllReturnProduct = New MyXPButton.MyXPButton
        Me.xptDisplayReturnOrder = New XPTable.Models.Table
        Me.cmlReturnOrder = New XPTable.Models.ColumnModel
        Me.txtColNo = New XPTable.Models.TextColumn
        Me.txtColReturnOrder = New XPTable.Models.TextColumn
        Me.txtColReturnAmount = New XPTable.Models.TextColumn
        Me.txtColLeftAmount = New XPTable.Models.TextColumn
        Me.cmdColDelete = New XPTable.Models.ButtonColumn
        Me.tmlReturnOrder = New XPTable.Models.TableModel
        Me.xcmdSubmitReturnProduct = New MyXPButton.MyXPButton
        Me.pnlHeader = New ExtendedDotNET.Controls.Panels.Panel
        Me.cmdCancel = New MyXPButton.MyXPButton
        Me.lblHeader = New System.Windows.Forms.Label
        Me.picCashOut = New System.Windows.Forms.PictureBox
        Me.picCashIn = New System.Windows.Forms.PictureBox
        Me.chkPrintReturnOrder = New System.Windows.Forms.CheckBox
        Me.grbOrderDetail.SuspendLayout()
        Me.pnlNumberKeyPad.SuspendLayout()
        Me.pnlOrderDetail.SuspendLayout()
        Me.grbReturnOrder.SuspendLayout()
        CType(Me.xptDisplayReturnOrder, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlHeader.SuspendLayout()
        CType(Me.picCashOut, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picCashIn, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'grbOrderDetail
        '
        Me.grbOrderDetail.Controls.Add(Me.xcmdUpdateReturnProduct)
        Me.grbOrderDetail.Controls.Add(Me.cmdReturnProductDecreaseAmount)
        Me.grbOrderDetail.Controls.Add(Me.cmdReturnProductIncreaseAmount)
        Me.grbOrderDetail.Controls.Add(Me.txtReturnAmount)
        Me.grbOrderDetail.Controls.Add(Me.lblReturnAmount)
        Me.grbOrderDetail.Controls.Add(Me.pnlNumberKeyPad)
        Me.grbOrderDetail.Controls.Add(Me.txtOrderAmount)
        Me.grbOrderDetail.Controls.Add(Me.txtProductName)
        Me.grbOrderDetail.Controls.Add(Me.lblOrderAmount)
        Me.grbOrderDetail.Controls.Add(Me.lblProductName)
        Me.grbOrderDetail.Controls.Add(Me.pnlOrderDetail)
        Me.grbOrderDetail.Location = New System.Drawing.Point(538, 72)
        Me.grbOrderDetail.Name = "grbOrderDetail"
        Me.grbOrderDetail.Size = New System.Drawing.Size(459, 507)
        Me.grbOrderDetail.TabIndex = 0
        Me.grbOrderDetail.TabStop = False
        '
        'xcmdUpdateReturnProduct
        '
        Me.xcmdUpdateReturnProduct.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdUpdateReturnProduct.BackColor = System.Drawing.Color.Transparent
        Me.xcmdUpdateReturnProduct.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdUpdateReturnProduct.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdUpdateReturnProduct.ButtonColorA = System.Drawing.Color.FromArgb(CType(250, Byte), CType(250, Byte), CType(248, Byte))
        Me.xcmdUpdateReturnProduct.ButtonColorB = System.Drawing.Color.Silver
        Me.xcmdUpdateReturnProduct.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdUpdateReturnProduct.ForeColor = System.Drawing.Color.Navy
        Me.xcmdUpdateReturnProduct.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.xcmdUpdateReturnProduct.Location = New System.Drawing.Point(146, 449)
        Me.xcmdUpdateReturnProduct.Name = "xcmdUpdateReturnProduct"
        Me.xcmdUpdateReturnProduct.Size = New System.Drawing.Size(177, 53)
        Me.xcmdUpdateReturnProduct.TabIndex = 2
        Me.xcmdUpdateReturnProduct.Text = "Return Order"
        Me.xcmdUpdateReturnProduct.UseVisualStyleBackColor = False
        '
        'cmdReturnProductDecreaseAmount
        '
        Me.cmdReturnProductDecreaseAmount.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdReturnProductDecreaseAmount.BackColor = System.Drawing.Color.Transparent
        Me.cmdReturnProductDecreaseAmount.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdReturnProductDecreaseAmount.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.cmdReturnProductDecreaseAmount.ButtonColorA = System.Drawing.Color.FromArgb(CType(250, Byte), CType(250, Byte), CType(248, Byte))
        Me.cmdReturnProductDecreaseAmount.ButtonColorB = System.Drawing.Color.FromArgb(CType(192, Byte), CType(255, Byte), CType(192, Byte))
        Me.cmdReturnProductDecreaseAmount.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdReturnProductDecreaseAmount.ForeColor = System.Drawing.Color.Navy
        Me.cmdReturnProductDecreaseAmount.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdReturnProductDecreaseAmount.Location = New System.Drawing.Point(375, 274)
        Me.cmdReturnProductDecreaseAmount.Name = "cmdReturnProductDecreaseAmount"
        Me.cmdReturnProductDecreaseAmount.Size = New System.Drawing.Size(55, 50)
        Me.cmdReturnProductDecreaseAmount.TabIndex = 96
        Me.cmdReturnProductDecreaseAmount.Text = "-"
        Me.cmdReturnProductDecreaseAmount.UseVisualStyleBackColor = False
        '
        'cmdReturnProductIncreaseAmount
        '
        Me.cmdReturnProductIncreaseAmount.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdReturnProductIncreaseAmount.BackColor = System.Drawing.Color.Transparent
        Me.cmdReturnProductIncreaseAmount.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdReturnProductIncreaseAmount.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.cmdReturnProductIncreaseAmount.ButtonColorA = System.Drawing.Color.FromArgb(CType(250, Byte), CType(250, Byte), CType(248, Byte))
        Me.cmdReturnProductIncreaseAmount.ButtonColorB = System.Drawing.Color.FromArgb(CType(192, Byte), CType(255, Byte), CType(192, Byte))
        Me.cmdReturnProductIncreaseAmount.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdReturnProductIncreaseAmount.ForeColor = System.Drawing.Color.Navy
        Me.cmdReturnProductIncreaseAmount.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdReturnProductIncreaseAmount.Location = New System.Drawing.Point(314, 274)
        Me.cmdReturnProductIncreaseAmount.Name = "cmdReturnProductIncreaseAmount"
        Me.cmdReturnProductIncreaseAmount.Size = New System.Drawing.Size(55, 50)
        Me.cmdReturnProductIncreaseAmount.TabIndex = 95
        Me.cmdReturnProductIncreaseAmount.Text = "+"
        Me.cmdReturnProductIncreaseAmount.UseVisualStyleBackColor = False
        '
        'txtReturnAmount
        '
        Me.txtReturnAmount.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtReturnAmount.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtReturnAmount.Location = New System.Drawing.Point(125, 294)
        Me.txtReturnAmount.MaxLength = 8
        Me.txtReturnAmount.Name = "txtReturnAmount"
        Me.txtReturnAmount.Size = New System.Drawing.Size(183, 30)
        Me.txtReturnAmount.TabIndex = 93
        Me.txtReturnAmount.Text = "100"
        Me.txtReturnAmount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblReturnAmount
        '
        Me.lblReturnAmount.AutoSize = True
        Me.lblReturnAmount.BackColor = System.Drawing.Color.Transparent
        Me.lblReturnAmount.Font = New System.Drawing.Font("Browallia New", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblReturnAmount.ForeColor = System.Drawing.Color.Navy
        Me.lblReturnAmount.Location = New System.Drawing.Point(13, 294)
        Me.lblReturnAmount.Name = "lblReturnAmount"
        Me.lblReturnAmount.Size = New System.Drawing.Size(77, 27)
        Me.lblReturnAmount.TabIndex = 94
        Me.lblReturnAmount.Text = "จำนวนคืน"
        Me.lblReturnAmount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlNumberKeyPad
        '
        Me.pnlNumberKeyPad.Controls.Add(Me.cmdKeyPadSeven)
        Me.pnlNumberKeyPad.Controls.Add(Me.cmdKeyPadBack)
        Me.pnlNumberKeyPad.Controls.Add(Me.cmdKeyPadSix)
        Me.pnlNumberKeyPad.Controls.Add(Me.cmdKeyPadClear)
        Me.pnlNumberKeyPad.Controls.Add(Me.cmdKeyPadEight)
        Me.pnlNumberKeyPad.Controls.Add(Me.cmdKeyPadZero)
        Me.pnlNumberKeyPad.Controls.Add(Me.cmdKeyPadOne)
        Me.pnlNumberKeyPad.Controls.Add(Me.cmdKeyPadFive)
        Me.pnlNumberKeyPad.Controls.Add(Me.cmdKeyPadNine)
        Me.pnlNumberKeyPad.Controls.Add(Me.cmdKeyPadThree)
        Me.pnlNumberKeyPad.Controls.Add(Me.cmdKeyPadTwo)
        Me.pnlNumberKeyPad.Controls.Add(Me.cmdKeyPadFour)
        Me.pnlNumberKeyPad.Location = New System.Drawing.Point(61, 327)
        Me.pnlNumberKeyPad.Name = "pnlNumberKeyPad"
        Me.pnlNumberKeyPad.Size = New System.Drawing.Size(347, 117)
        Me.pnlNumberKeyPad.TabIndex = 3
        '
        'cmdKeyPadSeven
        '
        Me.cmdKeyPadSeven.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdKeyPadSeven.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdKeyPadSeven.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.cmdKeyPadSeven.ButtonColorA = System.Drawing.Color.FromArgb(CType(250, Byte), CType(250, Byte), CType(248, Byte))
        Me.cmdKeyPadSeven.ButtonColorB = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.cmdKeyPadSeven.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdKeyPadSeven.ForeColor = System.Drawing.Color.Black
        Me.cmdKeyPadSeven.Location = New System.Drawing.Point(118, 3)
        Me.cmdKeyPadSeven.Name = "cmdKeyPadSeven"
        Me.cmdKeyPadSeven.Size = New System.Drawing.Size(56, 56)
        Me.cmdKeyPadSeven.TabIndex = 6
        Me.cmdKeyPadSeven.Text = "7"
        Me.cmdKeyPadSeven.UseVisualStyleBackColor = True
        '
        'cmdKeyPadBack
        '
        Me.cmdKeyPadBack.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdKeyPadBack.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdKeyPadBack.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.cmdKeyPadBack.ButtonColorA = System.Drawing.Color.FromArgb(CType(250, Byte), CType(250, Byte), CType(248, Byte))
        Me.cmdKeyPadBack.ButtonColorB = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.cmdKeyPadBack.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdKeyPadBack.ForeColor = System.Drawing.Color.Black
        Me.cmdKeyPadBack.Location = New System.Drawing.Point(283, 60)
        Me.cmdKeyPadBack.Name = "cmdKeyPadBack"
        Me.cmdKeyPadBack.Size = New System.Drawing.Size(56, 56)
        Me.cmdKeyPadBack.TabIndex = 11
        Me.cmdKeyPadBack.Text = "<<"
        Me.cmdKeyPadBack.UseVisualStyleBackColor = True
        '
        'cmdKeyPadSix
        '
        Me.cmdKeyPadSix.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdKeyPadSix.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdKeyPadSix.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.cmdKeyPadSix.ButtonColorA = System.Drawing.Color.FromArgb(CType(250, Byte), CType(250, Byte), CType(248, Byte))
        Me.cmdKeyPadSix.ButtonColorB = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.cmdKeyPadSix.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdKeyPadSix.ForeColor = System.Drawing.Color.Black
        Me.cmdKeyPadSix.Location = New System.Drawing.Point(62, 3)
        Me.cmdKeyPadSix.Name = "cmdKeyPadSix"
        Me.cmdKeyPadSix.Size = New System.Drawing.Size(56, 56)
        Me.cmdKeyPadSix.TabIndex = 5
        Me.cmdKeyPadSix.Text = "6"
        Me.cmdKeyPadSix.UseVisualStyleBackColor = True
        '
        'cmdKeyPadClear
        '
        Me.cmdKeyPadClear.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdKeyPadClear.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdKeyPadClear.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.cmdKeyPadClear.ButtonColorA = System.Drawing.Color.FromArgb(CType(250, Byte), CType(250, Byte), CType(248, Byte))
        Me.cmdKeyPadClear.ButtonColorB = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.cmdKeyPadClear.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdKeyPadClear.ForeColor = System.Drawing.Color.Black
        Me.cmdKeyPadClear.Location = New System.Drawing.Point(283, 3)
        Me.cmdKeyPadClear.Name = "cmdKeyPadClear"
        Me.cmdKeyPadClear.Size = New System.Drawing.Size(56, 56)
        Me.cmdKeyPadClear.TabIndex = 10
        Me.cmdKeyPadClear.Text = "C"
        Me.cmdKeyPadClear.UseVisualStyleBackColor = True
        '
        'cmdKeyPadEight
        '
        Me.cmdKeyPadEight.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdKeyPadEight.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdKeyPadEight.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.cmdKeyPadEight.ButtonColorA = System.Drawing.Color.FromArgb(CType(250, Byte), CType(250, Byte), CType(248, Byte))
        Me.cmdKeyPadEight.ButtonColorB = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.cmdKeyPadEight.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdKeyPadEight.ForeColor = System.Drawing.Color.Black
        Me.cmdKeyPadEight.Location = New System.Drawing.Point(173, 3)
        Me.cmdKeyPadEight.Name = "cmdKeyPadEight"
        Me.cmdKeyPadEight.Size = New System.Drawing.Size(56, 56)
        Me.cmdKeyPadEight.TabIndex = 7
        Me.cmdKeyPadEight.Text = "8"
        Me.cmdKeyPadEight.UseVisualStyleBackColor = True
        '
        'cmdKeyPadZero
        '
        Me.cmdKeyPadZero.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdKeyPadZero.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdKeyPadZero.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.cmdKeyPadZero.ButtonColorA = System.Drawing.Color.FromArgb(CType(250, Byte), CType(250, Byte), CType(248, Byte))
        Me.cmdKeyPadZero.ButtonColorB = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.cmdKeyPadZero.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdKeyPadZero.ForeColor = System.Drawing.Color.Black
        Me.cmdKeyPadZero.Location = New System.Drawing.Point(228, 60)
        Me.cmdKeyPadZero.Name = "cmdKeyPadZero"
        Me.cmdKeyPadZero.Size = New System.Drawing.Size(56, 56)
        Me.cmdKeyPadZero.TabIndex = 9
        Me.cmdKeyPadZero.Text = "0"
        Me.cmdKeyPadZero.UseVisualStyleBackColor = True
        '
        'cmdKeyPadOne
        '
        Me.cmdKeyPadOne.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdKeyPadOne.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdKeyPadOne.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.cmdKeyPadOne.ButtonColorA = System.Drawing.Color.FromArgb(CType(250, Byte), CType(250, Byte), CType(248, Byte))
        Me.cmdKeyPadOne.ButtonColorB = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.cmdKeyPadOne.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdKeyPadOne.ForeColor = System.Drawing.Color.Black
        Me.cmdKeyPadOne.Location = New System.Drawing.Point(63, 60)
        Me.cmdKeyPadOne.Name = "cmdKeyPadOne"
        Me.cmdKeyPadOne.Size = New System.Drawing.Size(56, 56)
        Me.cmdKeyPadOne.TabIndex = 0
        Me.cmdKeyPadOne.Text = "1"
        Me.cmdKeyPadOne.UseVisualStyleBackColor = True
        '
        'cmdKeyPadFive
        '
        Me.cmdKeyPadFive.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdKeyPadFive.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdKeyPadFive.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.cmdKeyPadFive.ButtonColorA = System.Drawing.Color.FromArgb(CType(250, Byte), CType(250, Byte), CType(248, Byte))
        Me.cmdKeyPadFive.ButtonColorB = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.cmdKeyPadFive.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdKeyPadFive.ForeColor = System.Drawing.Color.Black
        Me.cmdKeyPadFive.Location = New System.Drawing.Point(7, 3)
        Me.cmdKeyPadFive.Name = "cmdKeyPadFive"
        Me.cmdKeyPadFive.Size = New System.Drawing.Size(56, 56)
        Me.cmdKeyPadFive.TabIndex = 4
        Me.cmdKeyPadFive.Text = "5"
        Me.cmdKeyPadFive.UseVisualStyleBackColor = True
        '
        'cmdKeyPadNine
        '
        Me.cmdKeyPadNine.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdKeyPadNine.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdKeyPadNine.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.cmdKeyPadNine.ButtonColorA = System.Drawing.Color.FromArgb(CType(250, Byte), CType(250, Byte), CType(248, Byte))
        Me.cmdKeyPadNine.ButtonColorB = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.cmdKeyPadNine.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdKeyPadNine.ForeColor = System.Drawing.Color.Black
        Me.cmdKeyPadNine.Location = New System.Drawing.Point(228, 3)
        Me.cmdKeyPadNine.Name = "cmdKeyPadNine"
        Me.cmdKeyPadNine.Size = New System.Drawing.Size(56, 56)
        Me.cmdKeyPadNine.TabIndex = 8
        Me.cmdKeyPadNine.Text = "9"
        Me.cmdKeyPadNine.UseVisualStyleBackColor = True
        '
        'cmdKeyPadThree
        '
        Me.cmdKeyPadThree.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdKeyPadThree.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdKeyPadThree.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.cmdKeyPadThree.ButtonColorA = System.Drawing.Color.FromArgb(CType(250, Byte), CType(250, Byte), CType(248, Byte))
        Me.cmdKeyPadThree.ButtonColorB = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.cmdKeyPadThree.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdKeyPadThree.ForeColor = System.Drawing.Color.Black
        Me.cmdKeyPadThree.Location = New System.Drawing.Point(173, 60)
        Me.cmdKeyPadThree.Name = "cmdKeyPadThree"
        Me.cmdKeyPadThree.Size = New System.Drawing.Size(56, 56)
        Me.cmdKeyPadThree.TabIndex = 2
        Me.cmdKeyPadThree.Text = "3"
        Me.cmdKeyPadThree.UseVisualStyleBackColor = True
        '
        'cmdKeyPadTwo
        '
        Me.cmdKeyPadTwo.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdKeyPadTwo.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdKeyPadTwo.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.cmdKeyPadTwo.ButtonColorA = System.Drawing.Color.FromArgb(CType(250, Byte), CType(250, Byte), CType(248, Byte))
        Me.cmdKeyPadTwo.ButtonColorB = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.cmdKeyPadTwo.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdKeyPadTwo.ForeColor = System.Drawing.Color.Black
        Me.cmdKeyPadTwo.Location = New System.Drawing.Point(118, 60)
        Me.cmdKeyPadTwo.Name = "cmdKeyPadTwo"
        Me.cmdKeyPadTwo.Size = New System.Drawing.Size(56, 56)
        Me.cmdKeyPadTwo.TabIndex = 1
        Me.cmdKeyPadTwo.Text = "2"
        Me.cmdKeyPadTwo.UseVisualStyleBackColor = True
        '
        'cmdKeyPadFour
        '
        Me.cmdKeyPadFour.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdKeyPadFour.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdKeyPadFour.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.cmdKeyPadFour.ButtonColorA = System.Drawing.Color.FromArgb(CType(250, Byte), CType(250, Byte), CType(248, Byte))
        Me.cmdKeyPadFour.ButtonColorB = System.Drawing.Color.FromArgb(CType(192, Byte), CType(192, Byte), CType(255, Byte))
        Me.cmdKeyPadFour.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdKeyPadFour.ForeColor = System.Drawing.Color.Black
        Me.cmdKeyPadFour.Location = New System.Drawing.Point(8, 60)
        Me.cmdKeyPadFour.Name = "cmdKeyPadFour"
        Me.cmdKeyPadFour.Size = New System.Drawing.Size(56, 56)
        Me.cmdKeyPadFour.TabIndex = 3
        Me.cmdKeyPadFour.Text = "4"
        Me.cmdKeyPadFour.UseVisualStyleBackColor = True
        '
        'txtOrderAmount
        '
        Me.txtOrderAmount.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtOrderAmount.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtOrderAmount.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtOrderAmount.Location = New System.Drawing.Point(125, 258)
        Me.txtOrderAmount.MaxLength = 8
        Me.txtOrderAmount.Name = "txtOrderAmount"
        Me.txtOrderAmount.Size = New System.Drawing.Size(183, 30)
        Me.txtOrderAmount.TabIndex = 1
        Me.txtOrderAmount.Text = "100"
        Me.txtOrderAmount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtProductName
        '
        Me.txtProductName.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.txtProductName.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtProductName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtProductName.Location = New System.Drawing.Point(125, 222)
        Me.txtProductName.MaxLength = 3
        Me.txtProductName.Name = "txtProductName"
        Me.txtProductName.ReadOnly = True
        Me.txtProductName.Size = New System.Drawing.Size(322, 30)
        Me.txtProductName.TabIndex = 0
        Me.txtProductName.Text = "ค่าน้ำ"
        '
        'lblOrderAmount
        '
        Me.lblOrderAmount.AutoSize = True
        Me.lblOrderAmount.BackColor = System.Drawing.Color.Transparent
        Me.lblOrderAmount.Font = New System.Drawing.Font("Browallia New", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblOrderAmount.ForeColor = System.Drawing.Color.Navy
        Me.lblOrderAmount.Location = New System.Drawing.Point(13, 258)
        Me.lblOrderAmount.Name = "lblOrderAmount"
        Me.lblOrderAmount.Size = New System.Drawing.Size(57, 27)
        Me.lblOrderAmount.TabIndex = 92
        Me.lblOrderAmount.Text = "จำนวน"
        Me.lblOrderAmount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblProductName
        '
        Me.lblProductName.AutoSize = True
        Me.lblProductName.BackColor = System.Drawing.Color.Transparent
        Me.lblProductName.Font = New System.Drawing.Font("Browallia New", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblProductName.ForeColor = System.Drawing.Color.Navy
        Me.lblProductName.Location = New System.Drawing.Point(13, 222)
        Me.lblProductName.Name = "lblProductName"
        Me.lblProductName.Size = New System.Drawing.Size(72, 27)
        Me.lblProductName.TabIndex = 91
        Me.lblProductName.Text = "รายการ :"
        Me.lblProductName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlOrderDetail
        '
        Me.pnlOrderDetail.Controls.Add(Me.cmdNextReturnOrder)
        Me.pnlOrderDetail.Controls.Add(Me.cmdReturnOrder5)
        Me.pnlOrderDetail.Controls.Add(Me.cmdReturnOrder10)
        Me.pnlOrderDetail.Controls.Add(Me.cmdReturnOrder8)
        Me.pnlOrderDetail.Controls.Add(Me.cmdReturnOrder4)
        Me.pnlOrderDetail.Controls.Add(Me.cmdReturnOrder9)
        Me.pnlOrderDetail.Controls.Add(Me.cmdReturnOrder7)
        Me.pnlOrderDetail.Controls.Add(Me.cmdReturnOrder3)
        Me.pnlOrderDetail.Controls.Add(Me.cmdReturnOrder6)
        Me.pnlOrderDetail.Controls.Add(Me.cmdReturnOrder2)
        Me.pnlOrderDetail.Controls.Add(Me.cmdPreviousReturnOrder)
        Me.pnlOrderDetail.Controls.Add(Me.cmdReturnOrder1)
        Me.pnlOrderDetail.Location = New System.Drawing.Point(5, 11)
        Me.pnlOrderDetail.Name = "pnlOrderDetail"
        Me.pnlOrderDetail.Size = New System.Drawing.Size(450, 200)
        Me.pnlOrderDetail.TabIndex = 1
        '
        'cmdNextReturnOrder
        '
        Me.cmdNextReturnOrder.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdNextReturnOrder.BackColor = System.Drawing.Color.Transparent
        Me.cmdNextReturnOrder.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdNextReturnOrder.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.cmdNextReturnOrder.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdNextReturnOrder.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdNextReturnOrder.Enabled = False
        Me.cmdNextReturnOrder.Font = New System.Drawing.Font("Wingdings 3", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.cmdNextReturnOrder.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdNextReturnOrder.Location = New System.Drawing.Point(336, 128)
        Me.cmdNextReturnOrder.Name = "cmdNextReturnOrder"
        Me.cmdNextReturnOrder.Size = New System.Drawing.Size(112, 62)
        Me.cmdNextReturnOrder.TabIndex = 15
        Me.cmdNextReturnOrder.Text = "â"
        Me.cmdNextReturnOrder.UseVisualStyleBackColor = False
        '
        'cmdReturnOrder5
        '
        Me.cmdReturnOrder5.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdReturnOrder5.BackColor = System.Drawing.Color.Transparent
        Me.cmdReturnOrder5.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdReturnOrder5.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.cmdReturnOrder5.ButtonColorA = System.Drawing.Color.FromArgb(CType(250, Byte), CType(250, Byte), CType(248, Byte))
        Me.cmdReturnOrder5.ButtonColorB = System.Drawing.Color.FromArgb(CType(255, Byte), CType(192, Byte), CType(255, Byte))
        Me.cmdReturnOrder5.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdReturnOrder5.Location = New System.Drawing.Point(3, 65)
        Me.cmdReturnOrder5.Name = "cmdReturnOrder5"
        Me.cmdReturnOrder5.Size = New System.Drawing.Size(112, 62)
        Me.cmdReturnOrder5.TabIndex = 4
        Me.cmdReturnOrder5.UseVisualStyleBackColor = False
        '
        'cmdReturnOrder10
        '
        Me.cmdReturnOrder10.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdReturnOrder10.BackColor = System.Drawing.Color.Transparent
        Me.cmdReturnOrder10.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdReturnOrder10.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.cmdReturnOrder10.ButtonColorA = System.Drawing.Color.FromArgb(CType(250, Byte), CType(250, Byte), CType(248, Byte))
        Me.cmdReturnOrder10.ButtonColorB = System.Drawing.Color.FromArgb(CType(255, Byte), CType(192, Byte), CType(255, Byte))
        Me.cmdReturnOrder10.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdReturnOrder10.Location = New System.Drawing.Point(225, 128)
        Me.cmdReturnOrder10.Name = "cmdReturnOrder10"
        Me.cmdReturnOrder10.Size = New System.Drawing.Size(112, 62)
        Me.cmdReturnOrder10.TabIndex = 9
        Me.cmdReturnOrder10.UseVisualStyleBackColor = False
        '
        'cmdReturnOrder8
        '
        Me.cmdReturnOrder8.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdReturnOrder8.BackColor = System.Drawing.Color.Transparent
        Me.cmdReturnOrder8.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdReturnOrder8.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.cmdReturnOrder8.ButtonColorA = System.Drawing.Color.FromArgb(CType(250, Byte), CType(250, Byte), CType(248, Byte))
        Me.cmdReturnOrder8.ButtonColorB = System.Drawing.Color.FromArgb(CType(255, Byte), CType(192, Byte), CType(255, Byte))
        Me.cmdReturnOrder8.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdReturnOrder8.Location = New System.Drawing.Point(336, 65)
        Me.cmdReturnOrder8.Name = "cmdReturnOrder8"
        Me.cmdReturnOrder8.Size = New System.Drawing.Size(112, 62)
        Me.cmdReturnOrder8.TabIndex = 7
        Me.cmdReturnOrder8.UseVisualStyleBackColor = False
        '
        'cmdReturnOrder4
        '
        Me.cmdReturnOrder4.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdReturnOrder4.BackColor = System.Drawing.Color.Transparent
        Me.cmdReturnOrder4.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdReturnOrder4.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.cmdReturnOrder4.ButtonColorA = System.Drawing.Color.FromArgb(CType(250, Byte), CType(250, Byte), CType(248, Byte))
        Me.cmdReturnOrder4.ButtonColorB = System.Drawing.Color.FromArgb(CType(255, Byte), CType(192, Byte), CType(255, Byte))
        Me.cmdReturnOrder4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdReturnOrder4.Location = New System.Drawing.Point(336, 3)
        Me.cmdReturnOrder4.Name = "cmdReturnOrder4"
        Me.cmdReturnOrder4.Size = New System.Drawing.Size(112, 62)
        Me.cmdReturnOrder4.TabIndex = 3
        Me.cmdReturnOrder4.UseVisualStyleBackColor = False
        '
        'cmdReturnOrder9
        '
        Me.cmdReturnOrder9.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdReturnOrder9.BackColor = System.Drawing.Color.Transparent
        Me.cmdReturnOrder9.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdReturnOrder9.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.cmdReturnOrder9.ButtonColorA = System.Drawing.Color.FromArgb(CType(250, Byte), CType(250, Byte), CType(248, Byte))
        Me.cmdReturnOrder9.ButtonColorB = System.Drawing.Color.FromArgb(CType(255, Byte), CType(192, Byte), CType(255, Byte))
        Me.cmdReturnOrder9.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdReturnOrder9.Location = New System.Drawing.Point(114, 128)
        Me.cmdReturnOrder9.Name = "cmdReturnOrder9"
        Me.cmdReturnOrder9.Size = New System.Drawing.Size(112, 62)
        Me.cmdReturnOrder9.TabIndex = 8
        Me.cmdReturnOrder9.UseVisualStyleBackColor = False
        '
        'cmdReturnOrder7
        '
        Me.cmdReturnOrder7.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdReturnOrder7.BackColor = System.Drawing.Color.Transparent
        Me.cmdReturnOrder7.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdReturnOrder7.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.cmdReturnOrder7.ButtonColorA = System.Drawing.Color.FromArgb(CType(250, Byte), CType(250, Byte), CType(248, Byte))
        Me.cmdReturnOrder7.ButtonColorB = System.Drawing.Color.FromArgb(CType(255, Byte), CType(192, Byte), CType(255, Byte))
        Me.cmdReturnOrder7.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdReturnOrder7.Location = New System.Drawing.Point(225, 65)
        Me.cmdReturnOrder7.Name = "cmdReturnOrder7"
        Me.cmdReturnOrder7.Size = New System.Drawing.Size(112, 62)
        Me.cmdReturnOrder7.TabIndex = 6
        Me.cmdReturnOrder7.UseVisualStyleBackColor = False
        '
        'cmdReturnOrder3
        '
        Me.cmdReturnOrder3.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdReturnOrder3.BackColor = System.Drawing.Color.Transparent
        Me.cmdReturnOrder3.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdReturnOrder3.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.cmdReturnOrder3.ButtonColorA = System.Drawing.Color.FromArgb(CType(250, Byte), CType(250, Byte), CType(248, Byte))
        Me.cmdReturnOrder3.ButtonColorB = System.Drawing.Color.FromArgb(CType(255, Byte), CType(192, Byte), CType(255, Byte))
        Me.cmdReturnOrder3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdReturnOrder3.Location = New System.Drawing.Point(225, 3)
        Me.cmdReturnOrder3.Name = "cmdReturnOrder3"
        Me.cmdReturnOrder3.Size = New System.Drawing.Size(112, 62)
        Me.cmdReturnOrder3.TabIndex = 2
        Me.cmdReturnOrder3.UseVisualStyleBackColor = False
        '
        'cmdReturnOrder6
        '
        Me.cmdReturnOrder6.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdReturnOrder6.BackColor = System.Drawing.Color.Transparent
        Me.cmdReturnOrder6.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdReturnOrder6.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.cmdReturnOrder6.ButtonColorA = System.Drawing.Color.FromArgb(CType(250, Byte), CType(250, Byte), CType(248, Byte))
        Me.cmdReturnOrder6.ButtonColorB = System.Drawing.Color.FromArgb(CType(255, Byte), CType(192, Byte), CType(255, Byte))
        Me.cmdReturnOrder6.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdReturnOrder6.Location = New System.Drawing.Point(114, 65)
        Me.cmdReturnOrder6.Name = "cmdReturnOrder6"
        Me.cmdReturnOrder6.Size = New System.Drawing.Size(112, 62)
        Me.cmdReturnOrder6.TabIndex = 5
        Me.cmdReturnOrder6.UseVisualStyleBackColor = False
        '
        'cmdReturnOrder2
        '
        Me.cmdReturnOrder2.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdReturnOrder2.BackColor = System.Drawing.Color.Transparent
        Me.cmdReturnOrder2.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdReturnOrder2.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.cmdReturnOrder2.ButtonColorA = System.Drawing.Color.FromArgb(CType(250, Byte), CType(250, Byte), CType(248, Byte))
        Me.cmdReturnOrder2.ButtonColorB = System.Drawing.Color.FromArgb(CType(255, Byte), CType(192, Byte), CType(255, Byte))
        Me.cmdReturnOrder2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdReturnOrder2.Location = New System.Drawing.Point(114, 3)
        Me.cmdReturnOrder2.Name = "cmdReturnOrder2"
        Me.cmdReturnOrder2.Size = New System.Drawing.Size(112, 62)
        Me.cmdReturnOrder2.TabIndex = 1
        Me.cmdReturnOrder2.UseVisualStyleBackColor = False
        '
        'cmdPreviousReturnOrder
        '
        Me.cmdPreviousReturnOrder.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdPreviousReturnOrder.BackColor = System.Drawing.Color.Transparent
        Me.cmdPreviousReturnOrder.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdPreviousReturnOrder.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.cmdPreviousReturnOrder.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdPreviousReturnOrder.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdPreviousReturnOrder.Enabled = False
        Me.cmdPreviousReturnOrder.Font = New System.Drawing.Font("Wingdings 3", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.cmdPreviousReturnOrder.ForeColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.cmdPreviousReturnOrder.Location = New System.Drawing.Point(3, 128)
        Me.cmdPreviousReturnOrder.Name = "cmdPreviousReturnOrder"
        Me.cmdPreviousReturnOrder.Size = New System.Drawing.Size(112, 62)
        Me.cmdPreviousReturnOrder.TabIndex = 14
        Me.cmdPreviousReturnOrder.Text = "á"
        Me.cmdPreviousReturnOrder.UseVisualStyleBackColor = False
        '
        'cmdReturnOrder1
        '
        Me.cmdReturnOrder1.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdReturnOrder1.BackColor = System.Drawing.Color.Transparent
        Me.cmdReturnOrder1.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdReturnOrder1.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.cmdReturnOrder1.ButtonColorA = System.Drawing.Color.FromArgb(CType(250, Byte), CType(250, Byte), CType(248, Byte))
        Me.cmdReturnOrder1.ButtonColorB = System.Drawing.Color.FromArgb(CType(255, Byte), CType(192, Byte), CType(255, Byte))
        Me.cmdReturnOrder1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdReturnOrder1.Location = New System.Drawing.Point(3, 3)
        Me.cmdReturnOrder1.Name = "cmdReturnOrder1"
        Me.cmdReturnOrder1.Size = New System.Drawing.Size(112, 62)
        Me.cmdReturnOrder1.TabIndex = 0
        Me.cmdReturnOrder1.UseVisualStyleBackColor = False
        '
        'grbReturnOrder
        '
        Me.grbReturnOrder.Controls.Add(Me.xcmdRemoveAllReturnProduct)
        Me.grbReturnOrder.Controls.Add(Me.xptDisplayReturnOrder)
        Me.grbReturnOrder.Location = New System.Drawing.Point(4, 70)
        Me.grbReturnOrder.Name = "grbReturnOrder"
        Me.grbReturnOrder.Size = New System.Drawing.Size(530, 509)
        Me.grbReturnOrder.TabIndex = 1
        Me.grbReturnOrder.TabStop = False
        '
        'xcmdRemoveAllReturnProduct
        '
        Me.xcmdRemoveAllReturnProduct.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdRemoveAllReturnProduct.BackColor = System.Drawing.Color.Transparent
        Me.xcmdRemoveAllReturnProduct.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdRemoveAllReturnProduct.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdRemoveAllReturnProduct.ButtonColorA = System.Drawing.Color.FromArgb(CType(250, Byte), CType(250, Byte), CType(248, Byte))
        Me.xcmdRemoveAllReturnProduct.ButtonColorB = System.Drawing.Color.Silver
        Me.xcmdRemoveAllReturnProduct.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdRemoveAllReturnProduct.ForeColor = System.Drawing.Color.Navy
        Me.xcmdRemoveAllReturnProduct.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdRemoveAllReturnProduct.Location = New System.Drawing.Point(30, 451)
        Me.xcmdRemoveAllReturnProduct.Name = "xcmdRemoveAllReturnProduct"
        Me.xcmdRemoveAllReturnProduct.Size = New System.Drawing.Size(135, 49)
        Me.xcmdRemoveAllReturnProduct.TabIndex = 0
        Me.xcmdRemoveAllReturnProduct.Text = "Clear All"
        Me.xcmdRemoveAllReturnProduct.UseVisualStyleBackColor = False
        '
        'xptDisplayReturnOrder
        '
        Me.xptDisplayReturnOrder.AlternatingRowColor = System.Drawing.Color.AliceBlue
        Me.xptDisplayReturnOrder.ColumnModel = Me.cmlReturnOrder
        Me.xptDisplayReturnOrder.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xptDisplayReturnOrder.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.xptDisplayReturnOrder.FullRowSelect = True
        Me.xptDisplayReturnOrder.GridColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.xptDisplayReturnOrder.GridLines = XPTable.Models.GridLines.Both
        Me.xptDisplayReturnOrder.GridLineStyle = XPTable.Models.GridLineStyle.Dash
        Me.xptDisplayReturnOrder.HeaderFont = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xptDisplayReturnOrder.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.xptDisplayReturnOrder.Location = New System.Drawing.Point(7, 13)
        Me.xptDisplayReturnOrder.Name = "xptDisplayReturnOrder"
        Me.xptDisplayReturnOrder.NoItemsText = ""
        Me.xptDisplayReturnOrder.Size = New System.Drawing.Size(515, 432)
        Me.xptDisplayReturnOrder.TabIndex = 99
        Me.xptDisplayReturnOrder.TableModel = Me.tmlReturnOrder
        Me.xptDisplayReturnOrder.Text = "table1"
        '
        'cmlReturnOrder
        '
        Me.cmlReturnOrder.Columns.AddRange(New XPTable.Models.Column() {Me.txtColNo, Me.txtColReturnOrder, Me.txtColReturnAmount, Me.txtColLeftAmount, Me.cmdColDelete})
        '
        'txtColNo
        '
        Me.txtColNo.Editable = False
        Me.txtColNo.Width = 20
        '
        'txtColReturnOrder
        '
        Me.txtColReturnOrder.Editable = False
        Me.txtColReturnOrder.Text = "รายการ"
        Me.txtColReturnOrder.Width = 200
        '
        'txtColReturnAmount
        '
        Me.txtColReturnAmount.Alignment = XPTable.Models.ColumnAlignment.Center
        Me.txtColReturnAmount.Editable = False
        Me.txtColReturnAmount.Text = "จน. ที่คืน"
        Me.txtColReturnAmount.Width = 100
        '
        'txtColLeftAmount
        '
        Me.txtColLeftAmount.Alignment = XPTable.Models.ColumnAlignment.Center
        Me.txtColLeftAmount.Text = "จน. คงเหลือ"
        Me.txtColLeftAmount.Width = 100
        '
        'cmdColDelete
        '
        Me.cmdColDelete.Text = "ลบ"
        Me.cmdColDelete.Width = 70
        '
        'tmlReturnOrder
        '
        Me.tmlReturnOrder.RowHeight = 30
        '
        'xcmdSubmitReturnProduct
        '
        Me.xcmdSubmitReturnProduct.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdSubmitReturnProduct.BackColor = System.Drawing.Color.Transparent
        Me.xcmdSubmitReturnProduct.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdSubmitReturnProduct.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdSubmitReturnProduct.ButtonColorA = System.Drawing.Color.FromArgb(CType(250, Byte), CType(250, Byte), CType(248, Byte))
        Me.xcmdSubmitReturnProduct.ButtonColorB = System.Drawing.Color.Silver
        Me.xcmdSubmitReturnProduct.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdSubmitReturnProduct.ForeColor = System.Drawing.Color.Navy
        Me.xcmdSubmitReturnProduct.Image = CType(myResources.GetObject("xcmdSubmitReturnProduct.Image"), System.Drawing.Image)
        Me.xcmdSubmitReturnProduct.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdSubmitReturnProduct.Location = New System.Drawing.Point(418, 585)
        Me.xcmdSubmitReturnProduct.Name = "xcmdSubmitReturnProduct"
        Me.xcmdSubmitReturnProduct.Size = New System.Drawing.Size(181, 61)
        Me.xcmdSubmitReturnProduct.TabIndex = 2
        Me.xcmdSubmitReturnProduct.Text = "Submit"
        Me.xcmdSubmitReturnProduct.UseVisualStyleBackColor = False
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
        Me.pnlHeader.Controls.Add(Me.lblHeader)
        Me.pnlHeader.Controls.Add(Me.picCashOut)
        Me.pnlHeader.Controls.Add(Me.picCashIn)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Font = New System.Drawing.Font("Arial", 14.0!)
        Me.pnlHeader.GradientDirection = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
        Me.pnlHeader.GradientEnd = System.Drawing.Color.FromArgb(CType(CType(175, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlHeader.GradientStart = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlHeader.IconVisible = False
        Me.pnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.PanelIcon = Nothing
        Me.pnlHeader.Size = New System.Drawing.Size(1002, 67)
        Me.pnlHeader.Style = ExtendedDotNET.Controls.BorderStyle.Bevel
        Me.pnlHeader.TabIndex = 4
        Me.pnlHeader.TextAntialias = True
        '
        'cmdCancel
        '
        Me.cmdCancel.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdCancel.BackColor = System.Drawing.Color.Transparent
        Me.cmdCancel.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdCancel.BtnStyle = MyXPButton.emunType.XPStyle.XPStyleNoBorder
        Me.cmdCancel.ButtonColorA = System.Drawing.Color.FromArgb(CType(250, Byte), CType(250, Byte), CType(248, Byte))
        Me.cmdCancel.ButtonColorB = System.Drawing.Color.FromArgb(CType(240, Byte), CType(240, Byte), CType(234, Byte))
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.Color.Maroon
        Me.cmdCancel.Location = New System.Drawing.Point(827, 8)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(148, 50)
        Me.cmdCancel.TabIndex = 0
        Me.cmdCancel.Text = "Close"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'lblHeader
        '
        Me.lblHeader.AutoSize = True
        Me.lblHeader.BackColor = System.Drawing.Color.Transparent
        Me.lblHeader.Font = New System.Drawing.Font("Browallia New", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblHeader.ForeColor = System.Drawing.Color.Navy
        Me.lblHeader.Location = New System.Drawing.Point(85, 14)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(157, 38)
        Me.lblHeader.TabIndex = 3
        Me.lblHeader.Text = "Return Product"
        '
        'picCashOut
        '
        Me.picCashOut.BackColor = System.Drawing.Color.Transparent
        Me.picCashOut.Image = CType(myResources.GetObject("picCashOut.Image"), System.Drawing.Image)
        Me.picCashOut.Location = New System.Drawing.Point(24, 8)
        Me.picCashOut.Name = "picCashOut"
        Me.picCashOut.Size = New System.Drawing.Size(51, 50)
        Me.picCashOut.TabIndex = 48
        Me.picCashOut.TabStop = False
        '
        'picCashIn
        '
        Me.picCashIn.BackColor = System.Drawing.Color.Transparent
        Me.picCashIn.Image = CType(myResources.GetObject("picCashIn.Image"), System.Drawing.Image)
        Me.picCashIn.Location = New System.Drawing.Point(24, 8)
        Me.picCashIn.Name = "picCashIn"
        Me.picCashIn.Size = New System.Drawing.Size(51, 50)
        Me.picCashIn.TabIndex = 47
        Me.picCashIn.TabStop = False
        '
        'chkPrintReturnOrder
        '
        Me.chkPrintReturnOrder.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkPrintReturnOrder.ForeColor = System.Drawing.Color.Navy
        Me.chkPrintReturnOrder.Location = New System.Drawing.Point(45, 606)
        Me.chkPrintReturnOrder.Name = "chkPrintReturnOrder"
        Me.chkPrintReturnOrder.Size = New System.Drawing.Size(197, 24)
        Me.chkPrintReturnOrder.TabIndex = 3
        Me.chkPrintReturnOrder.Text = "พิมพ์รายการที่คืน"
        '
        'frmReturnOrder
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(1002, 655)
        Me.Controls.Add(Me.chkPrintReturnOrder)
        Me.Controls.Add(Me.grbReturnOrder)
        Me.Controls.Add(Me.pnlHeader)
        Me.Controls.Add(Me.xcmdSubmitReturnProduct)
        Me.Controls.Add(Me.grbOrderDetail)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReturnOrder"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Return Product"
        Me.grbOrderDetail.ResumeLayout(False)
        Me.grbOrderDetail.PerformLayout()
        Me.pnlNumberKeyPad.ResumeLayout(False)
        Me.pnlOrderDetail.ResumeLayout(False)
        Me.grbReturnOrder.ResumeLayout(False)
        CType(Me.xptDisplayReturnOrder, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        CType(Me.picCashOut, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picCashIn, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
