<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmBonusProduct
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

    Friend WithEvents pnlHeader As ExtendedDotNET.Controls.Panels.Panel
    Friend WithEvents xcmdAddBonusProduct As MyXPButton.MyXPButton
    Friend WithEvents picHeader As System.Windows.Forms.PictureBox
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents txtAmountLeft As System.Windows.Forms.Label
    Friend WithEvents lblAmountLeft As System.Windows.Forms.Label
    Friend WithEvents pnlBonusProductDept As System.Windows.Forms.Panel
    Friend WithEvents cmdNextBonusProductDept As MyXPButton.MyXPButton
    Friend WithEvents cmdBonusProductDept9 As MyXPButton.MyXPButton
    Friend WithEvents cmdBonusProductDept7 As MyXPButton.MyXPButton
    Friend WithEvents cmdBonusProductDept5 As MyXPButton.MyXPButton
    Friend WithEvents cmdBonusProductDept10 As MyXPButton.MyXPButton
    Friend WithEvents cmdBonusProductDept4 As MyXPButton.MyXPButton
    Friend WithEvents cmdBonusProductDept8 As MyXPButton.MyXPButton
    Friend WithEvents cmdBonusProductDept3 As MyXPButton.MyXPButton
    Friend WithEvents cmdBonusProductDept6 As MyXPButton.MyXPButton
    Friend WithEvents cmdBonusProductDept2 As MyXPButton.MyXPButton
    Friend WithEvents cmdPreviousBonusProductDept As MyXPButton.MyXPButton
    Friend WithEvents cmdBonusProductDept1 As MyXPButton.MyXPButton
    Friend WithEvents xptAddBonusProduct As XPTable.Models.Table
    Friend WithEvents pnlBonusProduct As System.Windows.Forms.Panel
    Friend WithEvents cmdNextBonusProduct As MyXPButton.MyXPButton
    Friend WithEvents cmdBonusProduct26 As MyXPButton.MyXPButton
    Friend WithEvents cmdBonusProduct25 As MyXPButton.MyXPButton
    Friend WithEvents cmdBonusProduct20 As MyXPButton.MyXPButton
    Private WithEvents cmdBonusProduct10 As MyXPButton.MyXPButton
    Friend WithEvents cmdBonusProduct15 As MyXPButton.MyXPButton
    Friend WithEvents cmdBonusProduct5 As MyXPButton.MyXPButton
    Friend WithEvents cmdBonusProduct24 As MyXPButton.MyXPButton
    Friend WithEvents cmdBonusProduct19 As MyXPButton.MyXPButton
    Friend WithEvents cmdBonusProduct9 As MyXPButton.MyXPButton
    Friend WithEvents cmdBonusProduct14 As MyXPButton.MyXPButton
    Friend WithEvents cmdBonusProduct4 As MyXPButton.MyXPButton
    Friend WithEvents cmdBonusProduct23 As MyXPButton.MyXPButton
    Friend WithEvents cmdBonusProduct18 As MyXPButton.MyXPButton
    Friend WithEvents cmdBonusProduct8 As MyXPButton.MyXPButton
    Friend WithEvents cmdBonusProduct13 As MyXPButton.MyXPButton
    Friend WithEvents cmdBonusProduct3 As MyXPButton.MyXPButton
    Friend WithEvents cmdBonusProduct22 As MyXPButton.MyXPButton
    Friend WithEvents cmdBonusProduct17 As MyXPButton.MyXPButton
    Friend WithEvents cmdBonusProduct7 As MyXPButton.MyXPButton
    Friend WithEvents cmdBonusProduct12 As MyXPButton.MyXPButton
    Friend WithEvents cmdBonusProduct2 As MyXPButton.MyXPButton
    Friend WithEvents cmdPreviousBonusProduct As MyXPButton.MyXPButton
    Friend WithEvents cmdBonusProduct21 As MyXPButton.MyXPButton
    Friend WithEvents cmdBonusProduct16 As MyXPButton.MyXPButton
    Friend WithEvents cmdBonusProduct6 As MyXPButton.MyXPButton
    Friend WithEvents cmdBonusProduct11 As MyXPButton.MyXPButton
    Friend WithEvents cmdBonusProduct1 As MyXPButton.MyXPButton
    Friend WithEvents cmlAddBonusProduct As XPTable.Models.ColumnModel
    Friend WithEvents tmlAddBonusProduct As XPTable.Models.TableModel
    Friend WithEvents txtColNo As XPTable.Models.TextColumn
    Friend WithEvents txtColProductName As XPTable.Models.TextColumn
    Friend WithEvents txtColAmount As XPTable.Models.TextColumn
    Friend WithEvents txtColRetailPrice As XPTable.Models.TextColumn
    Friend WithEvents txtColPrice As XPTable.Models.TextColumn
    Friend WithEvents cmdColDeleteBonusProduct As XPTable.Models.ButtonColumn

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmBonusProduct))
        Me.pnlHeader = New ExtendedDotNET.Controls.Panels.Panel()
        Me.xcmdAddBonusProduct = New MyXPButton.MyXPButton()
        Me.picHeader = New System.Windows.Forms.PictureBox()
        Me.lblHeader = New System.Windows.Forms.Label()
        Me.txtAmountLeft = New System.Windows.Forms.Label()
        Me.lblAmountLeft = New System.Windows.Forms.Label()
        Me.pnlBonusProductDept = New System.Windows.Forms.Panel()
        Me.cmdNextBonusProductDept = New MyXPButton.MyXPButton()
        Me.cmdBonusProductDept9 = New MyXPButton.MyXPButton()
        Me.cmdBonusProductDept7 = New MyXPButton.MyXPButton()
        Me.cmdBonusProductDept5 = New MyXPButton.MyXPButton()
        Me.cmdBonusProductDept10 = New MyXPButton.MyXPButton()
        Me.cmdBonusProductDept4 = New MyXPButton.MyXPButton()
        Me.cmdBonusProductDept8 = New MyXPButton.MyXPButton()
        Me.cmdBonusProductDept3 = New MyXPButton.MyXPButton()
        Me.cmdBonusProductDept6 = New MyXPButton.MyXPButton()
        Me.cmdBonusProductDept2 = New MyXPButton.MyXPButton()
        Me.cmdPreviousBonusProductDept = New MyXPButton.MyXPButton()
        Me.cmdBonusProductDept1 = New MyXPButton.MyXPButton()
        Me.xptAddBonusProduct = New XPTable.Models.Table()
        Me.cmlAddBonusProduct = New XPTable.Models.ColumnModel()
        Me.txtColNo = New XPTable.Models.TextColumn()
        Me.txtColProductName = New XPTable.Models.TextColumn()
        Me.txtColAmount = New XPTable.Models.TextColumn()
        Me.txtColRetailPrice = New XPTable.Models.TextColumn()
        Me.txtColPrice = New XPTable.Models.TextColumn()
        Me.cmdColDeleteBonusProduct = New XPTable.Models.ButtonColumn()
        Me.tmlAddBonusProduct = New XPTable.Models.TableModel()
        Me.pnlBonusProduct = New System.Windows.Forms.Panel()
        Me.cmdNextBonusProduct = New MyXPButton.MyXPButton()
        Me.cmdBonusProduct26 = New MyXPButton.MyXPButton()
        Me.cmdBonusProduct25 = New MyXPButton.MyXPButton()
        Me.cmdBonusProduct20 = New MyXPButton.MyXPButton()
        Me.cmdBonusProduct10 = New MyXPButton.MyXPButton()
        Me.cmdBonusProduct15 = New MyXPButton.MyXPButton()
        Me.cmdBonusProduct5 = New MyXPButton.MyXPButton()
        Me.cmdBonusProduct24 = New MyXPButton.MyXPButton()
        Me.cmdBonusProduct19 = New MyXPButton.MyXPButton()
        Me.cmdBonusProduct9 = New MyXPButton.MyXPButton()
        Me.cmdBonusProduct14 = New MyXPButton.MyXPButton()
        Me.cmdBonusProduct4 = New MyXPButton.MyXPButton()
        Me.cmdBonusProduct23 = New MyXPButton.MyXPButton()
        Me.cmdBonusProduct18 = New MyXPButton.MyXPButton()
        Me.cmdBonusProduct8 = New MyXPButton.MyXPButton()
        Me.cmdBonusProduct13 = New MyXPButton.MyXPButton()
        Me.cmdBonusProduct3 = New MyXPButton.MyXPButton()
        Me.cmdBonusProduct22 = New MyXPButton.MyXPButton()
        Me.cmdBonusProduct17 = New MyXPButton.MyXPButton()
        Me.cmdBonusProduct7 = New MyXPButton.MyXPButton()
        Me.cmdBonusProduct12 = New MyXPButton.MyXPButton()
        Me.cmdBonusProduct2 = New MyXPButton.MyXPButton()
        Me.cmdPreviousBonusProduct = New MyXPButton.MyXPButton()
        Me.cmdBonusProduct21 = New MyXPButton.MyXPButton()
        Me.cmdBonusProduct16 = New MyXPButton.MyXPButton()
        Me.cmdBonusProduct6 = New MyXPButton.MyXPButton()
        Me.cmdBonusProduct11 = New MyXPButton.MyXPButton()
        Me.cmdBonusProduct1 = New MyXPButton.MyXPButton()
        Me.pnlHeader.SuspendLayout()
        CType(Me.picHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBonusProductDept.SuspendLayout()
        CType(Me.xptAddBonusProduct, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlBonusProduct.SuspendLayout()
        Me.SuspendLayout()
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
        Me.pnlHeader.Controls.Add(Me.xcmdAddBonusProduct)
        Me.pnlHeader.Controls.Add(Me.picHeader)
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
        Me.pnlHeader.Size = New System.Drawing.Size(995, 67)
        Me.pnlHeader.Style = ExtendedDotNET.Controls.BorderStyle.Rounded
        Me.pnlHeader.TabIndex = 0
        Me.pnlHeader.TextAntialias = True
        '
        'xcmdAddBonusProduct
        '
        Me.xcmdAddBonusProduct.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdAddBonusProduct.BackColor = System.Drawing.Color.Transparent
        Me.xcmdAddBonusProduct.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdAddBonusProduct.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.xcmdAddBonusProduct.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.xcmdAddBonusProduct.ButtonColorB = System.Drawing.Color.FromArgb(192, 192, 255)
        Me.xcmdAddBonusProduct.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdAddBonusProduct.ForeColor = System.Drawing.Color.Navy
        Me.xcmdAddBonusProduct.Image = CType(resources.GetObject("xcmdAddBonusProduct.Image"), System.Drawing.Image)
        Me.xcmdAddBonusProduct.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdAddBonusProduct.Location = New System.Drawing.Point(813, 8)
        Me.xcmdAddBonusProduct.Name = "xcmdAddBonusProduct"
        Me.xcmdAddBonusProduct.Size = New System.Drawing.Size(170, 49)
        Me.xcmdAddBonusProduct.TabIndex = 0
        Me.xcmdAddBonusProduct.Text = "Apply"
        Me.xcmdAddBonusProduct.UseVisualStyleBackColor = False
        '
        'picHeader
        '
        Me.picHeader.BackColor = System.Drawing.Color.Transparent
        Me.picHeader.Image = CType(resources.GetObject("picHeader.Image"), System.Drawing.Image)
        Me.picHeader.Location = New System.Drawing.Point(18, 8)
        Me.picHeader.Name = "picHeader"
        Me.picHeader.Size = New System.Drawing.Size(51, 50)
        Me.picHeader.TabIndex = 99
        Me.picHeader.TabStop = False
        '
        'lblHeader
        '
        Me.lblHeader.AutoSize = True
        Me.lblHeader.BackColor = System.Drawing.Color.Transparent
        Me.lblHeader.Font = New System.Drawing.Font("Browallia New", 26.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblHeader.ForeColor = System.Drawing.Color.Navy
        Me.lblHeader.Location = New System.Drawing.Point(85, 12)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(179, 46)
        Me.lblHeader.TabIndex = 98
        Me.lblHeader.Text = "สินค้าโปรโมชั่น"
        '
        'txtAmountLeft
        '
        Me.txtAmountLeft.BackColor = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.txtAmountLeft.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAmountLeft.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtAmountLeft.ForeColor = System.Drawing.Color.Navy
        Me.txtAmountLeft.Location = New System.Drawing.Point(188, 78)
        Me.txtAmountLeft.Name = "txtAmountLeft"
        Me.txtAmountLeft.Size = New System.Drawing.Size(134, 31)
        Me.txtAmountLeft.TabIndex = 1
        Me.txtAmountLeft.Text = "3"
        Me.txtAmountLeft.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblAmountLeft
        '
        Me.lblAmountLeft.AutoSize = True
        Me.lblAmountLeft.BackColor = System.Drawing.Color.Transparent
        Me.lblAmountLeft.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblAmountLeft.ForeColor = System.Drawing.Color.Navy
        Me.lblAmountLeft.Location = New System.Drawing.Point(12, 85)
        Me.lblAmountLeft.Name = "lblAmountLeft"
        Me.lblAmountLeft.Size = New System.Drawing.Size(170, 19)
        Me.lblAmountLeft.TabIndex = 103
        Me.lblAmountLeft.Text = "จำนวนรายการที่แถม :"
        Me.lblAmountLeft.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlBonusProductDept
        '
        Me.pnlBonusProductDept.BackColor = System.Drawing.Color.Transparent
        Me.pnlBonusProductDept.Controls.Add(Me.cmdNextBonusProductDept)
        Me.pnlBonusProductDept.Controls.Add(Me.cmdBonusProductDept9)
        Me.pnlBonusProductDept.Controls.Add(Me.cmdBonusProductDept7)
        Me.pnlBonusProductDept.Controls.Add(Me.cmdBonusProductDept5)
        Me.pnlBonusProductDept.Controls.Add(Me.cmdBonusProductDept10)
        Me.pnlBonusProductDept.Controls.Add(Me.cmdBonusProductDept4)
        Me.pnlBonusProductDept.Controls.Add(Me.cmdBonusProductDept8)
        Me.pnlBonusProductDept.Controls.Add(Me.cmdBonusProductDept3)
        Me.pnlBonusProductDept.Controls.Add(Me.cmdBonusProductDept6)
        Me.pnlBonusProductDept.Controls.Add(Me.cmdBonusProductDept2)
        Me.pnlBonusProductDept.Controls.Add(Me.cmdPreviousBonusProductDept)
        Me.pnlBonusProductDept.Controls.Add(Me.cmdBonusProductDept1)
        Me.pnlBonusProductDept.Location = New System.Drawing.Point(504, 78)
        Me.pnlBonusProductDept.Name = "pnlBonusProductDept"
        Me.pnlBonusProductDept.Size = New System.Drawing.Size(486, 173)
        Me.pnlBonusProductDept.TabIndex = 3
        '
        'cmdNextBonusProductDept
        '
        Me.cmdNextBonusProductDept.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdNextBonusProductDept.BackColor = System.Drawing.Color.Transparent
        Me.cmdNextBonusProductDept.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdNextBonusProductDept.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdNextBonusProductDept.ButtonColorA = System.Drawing.Color.FromArgb(255, 224, 192)
        Me.cmdNextBonusProductDept.ButtonColorB = System.Drawing.Color.FromArgb(192, 64, 0)
        Me.cmdNextBonusProductDept.Enabled = False
        Me.cmdNextBonusProductDept.Font = New System.Drawing.Font("Wingdings 3", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.cmdNextBonusProductDept.ForeColor = System.Drawing.Color.FromArgb(128, 64, 0)
        Me.cmdNextBonusProductDept.Location = New System.Drawing.Point(363, 112)
        Me.cmdNextBonusProductDept.Name = "cmdNextBonusProductDept"
        Me.cmdNextBonusProductDept.Size = New System.Drawing.Size(120, 54)
        Me.cmdNextBonusProductDept.TabIndex = 11
        Me.cmdNextBonusProductDept.Text = "â"
        Me.cmdNextBonusProductDept.UseVisualStyleBackColor = False
        '
        'cmdBonusProductDept9
        '
        Me.cmdBonusProductDept9.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdBonusProductDept9.BackColor = System.Drawing.Color.Transparent
        Me.cmdBonusProductDept9.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdBonusProductDept9.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdBonusProductDept9.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdBonusProductDept9.ButtonColorB = System.Drawing.Color.FromArgb(255, 192, 128)
        Me.cmdBonusProductDept9.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdBonusProductDept9.Location = New System.Drawing.Point(123, 112)
        Me.cmdBonusProductDept9.Name = "cmdBonusProductDept9"
        Me.cmdBonusProductDept9.Size = New System.Drawing.Size(120, 54)
        Me.cmdBonusProductDept9.TabIndex = 8
        Me.cmdBonusProductDept9.UseVisualStyleBackColor = False
        '
        'cmdBonusProductDept7
        '
        Me.cmdBonusProductDept7.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdBonusProductDept7.BackColor = System.Drawing.Color.Transparent
        Me.cmdBonusProductDept7.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdBonusProductDept7.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdBonusProductDept7.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdBonusProductDept7.ButtonColorB = System.Drawing.Color.FromArgb(255, 192, 128)
        Me.cmdBonusProductDept7.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdBonusProductDept7.Location = New System.Drawing.Point(243, 58)
        Me.cmdBonusProductDept7.Name = "cmdBonusProductDept7"
        Me.cmdBonusProductDept7.Size = New System.Drawing.Size(120, 54)
        Me.cmdBonusProductDept7.TabIndex = 6
        Me.cmdBonusProductDept7.UseVisualStyleBackColor = False
        '
        'cmdBonusProductDept5
        '
        Me.cmdBonusProductDept5.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdBonusProductDept5.BackColor = System.Drawing.Color.Transparent
        Me.cmdBonusProductDept5.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdBonusProductDept5.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdBonusProductDept5.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdBonusProductDept5.ButtonColorB = System.Drawing.Color.FromArgb(255, 192, 128)
        Me.cmdBonusProductDept5.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdBonusProductDept5.Location = New System.Drawing.Point(3, 58)
        Me.cmdBonusProductDept5.Name = "cmdBonusProductDept5"
        Me.cmdBonusProductDept5.Size = New System.Drawing.Size(120, 54)
        Me.cmdBonusProductDept5.TabIndex = 4
        Me.cmdBonusProductDept5.UseVisualStyleBackColor = False
        '
        'cmdBonusProductDept10
        '
        Me.cmdBonusProductDept10.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdBonusProductDept10.BackColor = System.Drawing.Color.Transparent
        Me.cmdBonusProductDept10.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdBonusProductDept10.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdBonusProductDept10.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdBonusProductDept10.ButtonColorB = System.Drawing.Color.FromArgb(255, 192, 128)
        Me.cmdBonusProductDept10.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdBonusProductDept10.Location = New System.Drawing.Point(243, 112)
        Me.cmdBonusProductDept10.Name = "cmdBonusProductDept10"
        Me.cmdBonusProductDept10.Size = New System.Drawing.Size(120, 54)
        Me.cmdBonusProductDept10.TabIndex = 9
        Me.cmdBonusProductDept10.UseVisualStyleBackColor = False
        '
        'cmdBonusProductDept4
        '
        Me.cmdBonusProductDept4.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdBonusProductDept4.BackColor = System.Drawing.Color.Transparent
        Me.cmdBonusProductDept4.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdBonusProductDept4.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdBonusProductDept4.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdBonusProductDept4.ButtonColorB = System.Drawing.Color.FromArgb(255, 192, 128)
        Me.cmdBonusProductDept4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdBonusProductDept4.Location = New System.Drawing.Point(363, 4)
        Me.cmdBonusProductDept4.Name = "cmdBonusProductDept4"
        Me.cmdBonusProductDept4.Size = New System.Drawing.Size(120, 54)
        Me.cmdBonusProductDept4.TabIndex = 3
        Me.cmdBonusProductDept4.UseVisualStyleBackColor = False
        '
        'cmdBonusProductDept8
        '
        Me.cmdBonusProductDept8.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdBonusProductDept8.BackColor = System.Drawing.Color.Transparent
        Me.cmdBonusProductDept8.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdBonusProductDept8.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdBonusProductDept8.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdBonusProductDept8.ButtonColorB = System.Drawing.Color.FromArgb(255, 192, 128)
        Me.cmdBonusProductDept8.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdBonusProductDept8.Location = New System.Drawing.Point(363, 58)
        Me.cmdBonusProductDept8.Name = "cmdBonusProductDept8"
        Me.cmdBonusProductDept8.Size = New System.Drawing.Size(120, 54)
        Me.cmdBonusProductDept8.TabIndex = 7
        Me.cmdBonusProductDept8.UseVisualStyleBackColor = False
        '
        'cmdBonusProductDept3
        '
        Me.cmdBonusProductDept3.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdBonusProductDept3.BackColor = System.Drawing.Color.Transparent
        Me.cmdBonusProductDept3.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdBonusProductDept3.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdBonusProductDept3.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdBonusProductDept3.ButtonColorB = System.Drawing.Color.FromArgb(255, 192, 128)
        Me.cmdBonusProductDept3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdBonusProductDept3.Location = New System.Drawing.Point(243, 4)
        Me.cmdBonusProductDept3.Name = "cmdBonusProductDept3"
        Me.cmdBonusProductDept3.Size = New System.Drawing.Size(120, 54)
        Me.cmdBonusProductDept3.TabIndex = 2
        Me.cmdBonusProductDept3.UseVisualStyleBackColor = False
        '
        'cmdBonusProductDept6
        '
        Me.cmdBonusProductDept6.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdBonusProductDept6.BackColor = System.Drawing.Color.Transparent
        Me.cmdBonusProductDept6.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdBonusProductDept6.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdBonusProductDept6.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdBonusProductDept6.ButtonColorB = System.Drawing.Color.FromArgb(255, 192, 128)
        Me.cmdBonusProductDept6.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdBonusProductDept6.Location = New System.Drawing.Point(123, 58)
        Me.cmdBonusProductDept6.Name = "cmdBonusProductDept6"
        Me.cmdBonusProductDept6.Size = New System.Drawing.Size(120, 54)
        Me.cmdBonusProductDept6.TabIndex = 5
        Me.cmdBonusProductDept6.UseVisualStyleBackColor = False
        '
        'cmdBonusProductDept2
        '
        Me.cmdBonusProductDept2.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdBonusProductDept2.BackColor = System.Drawing.Color.Transparent
        Me.cmdBonusProductDept2.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdBonusProductDept2.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdBonusProductDept2.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdBonusProductDept2.ButtonColorB = System.Drawing.Color.FromArgb(255, 192, 128)
        Me.cmdBonusProductDept2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdBonusProductDept2.Location = New System.Drawing.Point(123, 4)
        Me.cmdBonusProductDept2.Name = "cmdBonusProductDept2"
        Me.cmdBonusProductDept2.Size = New System.Drawing.Size(120, 54)
        Me.cmdBonusProductDept2.TabIndex = 1
        Me.cmdBonusProductDept2.UseVisualStyleBackColor = False
        '
        'cmdPreviousBonusProductDept
        '
        Me.cmdPreviousBonusProductDept.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdPreviousBonusProductDept.BackColor = System.Drawing.Color.Transparent
        Me.cmdPreviousBonusProductDept.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdPreviousBonusProductDept.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdPreviousBonusProductDept.ButtonColorA = System.Drawing.Color.FromArgb(255, 224, 192)
        Me.cmdPreviousBonusProductDept.ButtonColorB = System.Drawing.Color.FromArgb(192, 64, 0)
        Me.cmdPreviousBonusProductDept.Font = New System.Drawing.Font("Wingdings 3", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.cmdPreviousBonusProductDept.ForeColor = System.Drawing.Color.FromArgb(128, 64, 0)
        Me.cmdPreviousBonusProductDept.Location = New System.Drawing.Point(3, 112)
        Me.cmdPreviousBonusProductDept.Name = "cmdPreviousBonusProductDept"
        Me.cmdPreviousBonusProductDept.Size = New System.Drawing.Size(120, 54)
        Me.cmdPreviousBonusProductDept.TabIndex = 10
        Me.cmdPreviousBonusProductDept.Text = "á"
        Me.cmdPreviousBonusProductDept.UseVisualStyleBackColor = False
        '
        'cmdBonusProductDept1
        '
        Me.cmdBonusProductDept1.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdBonusProductDept1.BackColor = System.Drawing.Color.Transparent
        Me.cmdBonusProductDept1.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdBonusProductDept1.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdBonusProductDept1.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdBonusProductDept1.ButtonColorB = System.Drawing.Color.FromArgb(255, 192, 128)
        Me.cmdBonusProductDept1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdBonusProductDept1.Location = New System.Drawing.Point(3, 4)
        Me.cmdBonusProductDept1.Name = "cmdBonusProductDept1"
        Me.cmdBonusProductDept1.Size = New System.Drawing.Size(120, 54)
        Me.cmdBonusProductDept1.TabIndex = 0
        Me.cmdBonusProductDept1.UseVisualStyleBackColor = False
        '
        'xptAddBonusProduct
        '
        Me.xptAddBonusProduct.AlternatingRowColor = System.Drawing.Color.LemonChiffon
        Me.xptAddBonusProduct.ColumnModel = Me.cmlAddBonusProduct
        Me.xptAddBonusProduct.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xptAddBonusProduct.ForeColor = System.Drawing.Color.FromArgb(0, 0, 192)
        Me.xptAddBonusProduct.GridColor = System.Drawing.Color.Silver
        Me.xptAddBonusProduct.GridLines = XPTable.Models.GridLines.Both
        Me.xptAddBonusProduct.GridLineStyle = XPTable.Models.GridLineStyle.Dash
        Me.xptAddBonusProduct.HeaderFont = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xptAddBonusProduct.Location = New System.Drawing.Point(12, 121)
        Me.xptAddBonusProduct.Name = "xptAddBonusProduct"
        Me.xptAddBonusProduct.NoItemsText = ""
        Me.xptAddBonusProduct.Size = New System.Drawing.Size(486, 517)
        Me.xptAddBonusProduct.TabIndex = 2
        Me.xptAddBonusProduct.TableModel = Me.tmlAddBonusProduct
        Me.xptAddBonusProduct.Text = "table1"
        '
        'cmlAddBonusProduct
        '
        Me.cmlAddBonusProduct.Columns.AddRange(New XPTable.Models.Column() {Me.txtColNo, Me.txtColProductName, Me.txtColAmount, Me.txtColRetailPrice, Me.txtColPrice, Me.cmdColDeleteBonusProduct})
        Me.cmlAddBonusProduct.HeaderHeight = 30
        '
        'txtColNo
        '
        Me.txtColNo.Editable = False
        Me.txtColNo.Width = 25
        '
        'txtColProductName
        '
        Me.txtColProductName.Editable = False
        Me.txtColProductName.Text = "รายการ"
        Me.txtColProductName.Width = 140
        '
        'txtColAmount
        '
        Me.txtColAmount.Editable = False
        Me.txtColAmount.Text = "จน."
        Me.txtColAmount.Width = 60
        '
        'txtColRetailPrice
        '
        Me.txtColRetailPrice.Editable = False
        Me.txtColRetailPrice.Text = "ราคาจริง"
        Me.txtColRetailPrice.Width = 90
        '
        'txtColPrice
        '
        Me.txtColPrice.Editable = False
        Me.txtColPrice.Text = "ราคาโปร"
        Me.txtColPrice.Width = 90
        '
        'cmdColDeleteBonusProduct
        '
        Me.cmdColDeleteBonusProduct.Text = "ลบ"
        Me.cmdColDeleteBonusProduct.Width = 55
        '
        'tmlAddBonusProduct
        '
        Me.tmlAddBonusProduct.RowHeight = 30
        '
        'pnlBonusProduct
        '
        Me.pnlBonusProduct.BackColor = System.Drawing.Color.Transparent
        Me.pnlBonusProduct.Controls.Add(Me.cmdNextBonusProduct)
        Me.pnlBonusProduct.Controls.Add(Me.cmdBonusProduct26)
        Me.pnlBonusProduct.Controls.Add(Me.cmdBonusProduct25)
        Me.pnlBonusProduct.Controls.Add(Me.cmdBonusProduct20)
        Me.pnlBonusProduct.Controls.Add(Me.cmdBonusProduct10)
        Me.pnlBonusProduct.Controls.Add(Me.cmdBonusProduct15)
        Me.pnlBonusProduct.Controls.Add(Me.cmdBonusProduct5)
        Me.pnlBonusProduct.Controls.Add(Me.cmdBonusProduct24)
        Me.pnlBonusProduct.Controls.Add(Me.cmdBonusProduct19)
        Me.pnlBonusProduct.Controls.Add(Me.cmdBonusProduct9)
        Me.pnlBonusProduct.Controls.Add(Me.cmdBonusProduct14)
        Me.pnlBonusProduct.Controls.Add(Me.cmdBonusProduct4)
        Me.pnlBonusProduct.Controls.Add(Me.cmdBonusProduct23)
        Me.pnlBonusProduct.Controls.Add(Me.cmdBonusProduct18)
        Me.pnlBonusProduct.Controls.Add(Me.cmdBonusProduct8)
        Me.pnlBonusProduct.Controls.Add(Me.cmdBonusProduct13)
        Me.pnlBonusProduct.Controls.Add(Me.cmdBonusProduct3)
        Me.pnlBonusProduct.Controls.Add(Me.cmdBonusProduct22)
        Me.pnlBonusProduct.Controls.Add(Me.cmdBonusProduct17)
        Me.pnlBonusProduct.Controls.Add(Me.cmdBonusProduct7)
        Me.pnlBonusProduct.Controls.Add(Me.cmdBonusProduct12)
        Me.pnlBonusProduct.Controls.Add(Me.cmdBonusProduct2)
        Me.pnlBonusProduct.Controls.Add(Me.cmdPreviousBonusProduct)
        Me.pnlBonusProduct.Controls.Add(Me.cmdBonusProduct21)
        Me.pnlBonusProduct.Controls.Add(Me.cmdBonusProduct16)
        Me.pnlBonusProduct.Controls.Add(Me.cmdBonusProduct6)
        Me.pnlBonusProduct.Controls.Add(Me.cmdBonusProduct11)
        Me.pnlBonusProduct.Controls.Add(Me.cmdBonusProduct1)
        Me.pnlBonusProduct.Location = New System.Drawing.Point(504, 257)
        Me.pnlBonusProduct.Name = "pnlBonusProduct"
        Me.pnlBonusProduct.Size = New System.Drawing.Size(486, 384)
        Me.pnlBonusProduct.TabIndex = 4
        '
        'cmdNextBonusProduct
        '
        Me.cmdNextBonusProduct.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdNextBonusProduct.BackColor = System.Drawing.Color.Transparent
        Me.cmdNextBonusProduct.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdNextBonusProduct.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdNextBonusProduct.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdNextBonusProduct.ButtonColorB = System.Drawing.Color.Red
        Me.cmdNextBonusProduct.Font = New System.Drawing.Font("Wingdings 3", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.cmdNextBonusProduct.ForeColor = System.Drawing.Color.Maroon
        Me.cmdNextBonusProduct.Location = New System.Drawing.Point(363, 327)
        Me.cmdNextBonusProduct.Name = "cmdNextBonusProduct"
        Me.cmdNextBonusProduct.Size = New System.Drawing.Size(120, 54)
        Me.cmdNextBonusProduct.TabIndex = 27
        Me.cmdNextBonusProduct.Text = "â"
        Me.cmdNextBonusProduct.UseVisualStyleBackColor = False
        '
        'cmdBonusProduct26
        '
        Me.cmdBonusProduct26.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdBonusProduct26.BackColor = System.Drawing.Color.Transparent
        Me.cmdBonusProduct26.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdBonusProduct26.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdBonusProduct26.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdBonusProduct26.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdBonusProduct26.ButtonColorB = System.Drawing.Color.FromArgb(255, 128, 128)
        Me.cmdBonusProduct26.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdBonusProduct26.Location = New System.Drawing.Point(243, 327)
        Me.cmdBonusProduct26.Name = "cmdBonusProduct26"
        Me.cmdBonusProduct26.Size = New System.Drawing.Size(120, 54)
        Me.cmdBonusProduct26.TabIndex = 25
        Me.cmdBonusProduct26.UseVisualStyleBackColor = False
        '
        'cmdBonusProduct25
        '
        Me.cmdBonusProduct25.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdBonusProduct25.BackColor = System.Drawing.Color.Transparent
        Me.cmdBonusProduct25.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdBonusProduct25.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdBonusProduct25.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdBonusProduct25.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdBonusProduct25.ButtonColorB = System.Drawing.Color.FromArgb(255, 128, 128)
        Me.cmdBonusProduct25.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdBonusProduct25.Location = New System.Drawing.Point(123, 327)
        Me.cmdBonusProduct25.Name = "cmdBonusProduct25"
        Me.cmdBonusProduct25.Size = New System.Drawing.Size(120, 54)
        Me.cmdBonusProduct25.TabIndex = 24
        Me.cmdBonusProduct25.UseVisualStyleBackColor = False
        '
        'cmdBonusProduct20
        '
        Me.cmdBonusProduct20.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdBonusProduct20.BackColor = System.Drawing.Color.Transparent
        Me.cmdBonusProduct20.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdBonusProduct20.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdBonusProduct20.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdBonusProduct20.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdBonusProduct20.ButtonColorB = System.Drawing.Color.FromArgb(255, 128, 128)
        Me.cmdBonusProduct20.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdBonusProduct20.Location = New System.Drawing.Point(363, 219)
        Me.cmdBonusProduct20.Name = "cmdBonusProduct20"
        Me.cmdBonusProduct20.Size = New System.Drawing.Size(120, 54)
        Me.cmdBonusProduct20.TabIndex = 19
        Me.cmdBonusProduct20.UseVisualStyleBackColor = False
        '
        'cmdBonusProduct10
        '
        Me.cmdBonusProduct10.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdBonusProduct10.BackColor = System.Drawing.Color.Transparent
        Me.cmdBonusProduct10.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdBonusProduct10.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdBonusProduct10.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdBonusProduct10.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdBonusProduct10.ButtonColorB = System.Drawing.Color.FromArgb(255, 128, 128)
        Me.cmdBonusProduct10.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdBonusProduct10.Location = New System.Drawing.Point(123, 111)
        Me.cmdBonusProduct10.Name = "cmdBonusProduct10"
        Me.cmdBonusProduct10.Size = New System.Drawing.Size(120, 54)
        Me.cmdBonusProduct10.TabIndex = 9
        Me.cmdBonusProduct10.UseVisualStyleBackColor = False
        '
        'cmdBonusProduct15
        '
        Me.cmdBonusProduct15.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdBonusProduct15.BackColor = System.Drawing.Color.Transparent
        Me.cmdBonusProduct15.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdBonusProduct15.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdBonusProduct15.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdBonusProduct15.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdBonusProduct15.ButtonColorB = System.Drawing.Color.FromArgb(255, 128, 128)
        Me.cmdBonusProduct15.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdBonusProduct15.Location = New System.Drawing.Point(243, 165)
        Me.cmdBonusProduct15.Name = "cmdBonusProduct15"
        Me.cmdBonusProduct15.Size = New System.Drawing.Size(120, 54)
        Me.cmdBonusProduct15.TabIndex = 14
        Me.cmdBonusProduct15.UseVisualStyleBackColor = False
        '
        'cmdBonusProduct5
        '
        Me.cmdBonusProduct5.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdBonusProduct5.BackColor = System.Drawing.Color.Transparent
        Me.cmdBonusProduct5.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.cmdBonusProduct5.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdBonusProduct5.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdBonusProduct5.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdBonusProduct5.ButtonColorB = System.Drawing.Color.FromArgb(255, 128, 128)
        Me.cmdBonusProduct5.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdBonusProduct5.Location = New System.Drawing.Point(3, 57)
        Me.cmdBonusProduct5.Name = "cmdBonusProduct5"
        Me.cmdBonusProduct5.Size = New System.Drawing.Size(120, 54)
        Me.cmdBonusProduct5.TabIndex = 4
        Me.cmdBonusProduct5.UseVisualStyleBackColor = False
        '
        'cmdBonusProduct24
        '
        Me.cmdBonusProduct24.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdBonusProduct24.BackColor = System.Drawing.Color.Transparent
        Me.cmdBonusProduct24.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdBonusProduct24.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdBonusProduct24.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdBonusProduct24.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdBonusProduct24.ButtonColorB = System.Drawing.Color.FromArgb(255, 128, 128)
        Me.cmdBonusProduct24.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdBonusProduct24.Location = New System.Drawing.Point(363, 273)
        Me.cmdBonusProduct24.Name = "cmdBonusProduct24"
        Me.cmdBonusProduct24.Size = New System.Drawing.Size(120, 54)
        Me.cmdBonusProduct24.TabIndex = 23
        Me.cmdBonusProduct24.UseVisualStyleBackColor = False
        '
        'cmdBonusProduct19
        '
        Me.cmdBonusProduct19.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdBonusProduct19.BackColor = System.Drawing.Color.Transparent
        Me.cmdBonusProduct19.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdBonusProduct19.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdBonusProduct19.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdBonusProduct19.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdBonusProduct19.ButtonColorB = System.Drawing.Color.FromArgb(255, 128, 128)
        Me.cmdBonusProduct19.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdBonusProduct19.Location = New System.Drawing.Point(243, 219)
        Me.cmdBonusProduct19.Name = "cmdBonusProduct19"
        Me.cmdBonusProduct19.Size = New System.Drawing.Size(120, 54)
        Me.cmdBonusProduct19.TabIndex = 18
        Me.cmdBonusProduct19.UseVisualStyleBackColor = False
        '
        'cmdBonusProduct9
        '
        Me.cmdBonusProduct9.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdBonusProduct9.BackColor = System.Drawing.Color.Transparent
        Me.cmdBonusProduct9.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdBonusProduct9.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdBonusProduct9.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdBonusProduct9.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdBonusProduct9.ButtonColorB = System.Drawing.Color.FromArgb(255, 128, 128)
        Me.cmdBonusProduct9.Location = New System.Drawing.Point(3, 111)
        Me.cmdBonusProduct9.Name = "cmdBonusProduct9"
        Me.cmdBonusProduct9.Size = New System.Drawing.Size(120, 54)
        Me.cmdBonusProduct9.TabIndex = 8
        Me.cmdBonusProduct9.UseVisualStyleBackColor = False
        '
        'cmdBonusProduct14
        '
        Me.cmdBonusProduct14.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdBonusProduct14.BackColor = System.Drawing.Color.Transparent
        Me.cmdBonusProduct14.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdBonusProduct14.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdBonusProduct14.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdBonusProduct14.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdBonusProduct14.ButtonColorB = System.Drawing.Color.FromArgb(255, 128, 128)
        Me.cmdBonusProduct14.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdBonusProduct14.Location = New System.Drawing.Point(123, 165)
        Me.cmdBonusProduct14.Name = "cmdBonusProduct14"
        Me.cmdBonusProduct14.Size = New System.Drawing.Size(120, 54)
        Me.cmdBonusProduct14.TabIndex = 13
        Me.cmdBonusProduct14.UseVisualStyleBackColor = False
        '
        'cmdBonusProduct4
        '
        Me.cmdBonusProduct4.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdBonusProduct4.BackColor = System.Drawing.Color.Transparent
        Me.cmdBonusProduct4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.cmdBonusProduct4.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdBonusProduct4.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdBonusProduct4.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdBonusProduct4.ButtonColorB = System.Drawing.Color.FromArgb(255, 128, 128)
        Me.cmdBonusProduct4.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdBonusProduct4.Location = New System.Drawing.Point(363, 3)
        Me.cmdBonusProduct4.Name = "cmdBonusProduct4"
        Me.cmdBonusProduct4.Size = New System.Drawing.Size(120, 54)
        Me.cmdBonusProduct4.TabIndex = 3
        Me.cmdBonusProduct4.UseVisualStyleBackColor = False
        '
        'cmdBonusProduct23
        '
        Me.cmdBonusProduct23.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdBonusProduct23.BackColor = System.Drawing.Color.Transparent
        Me.cmdBonusProduct23.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdBonusProduct23.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdBonusProduct23.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdBonusProduct23.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdBonusProduct23.ButtonColorB = System.Drawing.Color.FromArgb(255, 128, 128)
        Me.cmdBonusProduct23.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdBonusProduct23.Location = New System.Drawing.Point(243, 273)
        Me.cmdBonusProduct23.Name = "cmdBonusProduct23"
        Me.cmdBonusProduct23.Size = New System.Drawing.Size(120, 54)
        Me.cmdBonusProduct23.TabIndex = 22
        Me.cmdBonusProduct23.UseVisualStyleBackColor = False
        '
        'cmdBonusProduct18
        '
        Me.cmdBonusProduct18.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdBonusProduct18.BackColor = System.Drawing.Color.Transparent
        Me.cmdBonusProduct18.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdBonusProduct18.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdBonusProduct18.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdBonusProduct18.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdBonusProduct18.ButtonColorB = System.Drawing.Color.FromArgb(255, 128, 128)
        Me.cmdBonusProduct18.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdBonusProduct18.Location = New System.Drawing.Point(123, 219)
        Me.cmdBonusProduct18.Name = "cmdBonusProduct18"
        Me.cmdBonusProduct18.Size = New System.Drawing.Size(120, 54)
        Me.cmdBonusProduct18.TabIndex = 17
        Me.cmdBonusProduct18.UseVisualStyleBackColor = False
        '
        'cmdBonusProduct8
        '
        Me.cmdBonusProduct8.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdBonusProduct8.BackColor = System.Drawing.Color.Transparent
        Me.cmdBonusProduct8.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdBonusProduct8.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdBonusProduct8.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdBonusProduct8.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdBonusProduct8.ButtonColorB = System.Drawing.Color.FromArgb(255, 128, 128)
        Me.cmdBonusProduct8.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdBonusProduct8.Location = New System.Drawing.Point(363, 57)
        Me.cmdBonusProduct8.Name = "cmdBonusProduct8"
        Me.cmdBonusProduct8.Size = New System.Drawing.Size(120, 54)
        Me.cmdBonusProduct8.TabIndex = 7
        Me.cmdBonusProduct8.UseVisualStyleBackColor = False
        '
        'cmdBonusProduct13
        '
        Me.cmdBonusProduct13.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdBonusProduct13.BackColor = System.Drawing.Color.Transparent
        Me.cmdBonusProduct13.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdBonusProduct13.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdBonusProduct13.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdBonusProduct13.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdBonusProduct13.ButtonColorB = System.Drawing.Color.FromArgb(255, 128, 128)
        Me.cmdBonusProduct13.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdBonusProduct13.Location = New System.Drawing.Point(3, 165)
        Me.cmdBonusProduct13.Name = "cmdBonusProduct13"
        Me.cmdBonusProduct13.Size = New System.Drawing.Size(120, 54)
        Me.cmdBonusProduct13.TabIndex = 12
        Me.cmdBonusProduct13.UseVisualStyleBackColor = False
        '
        'cmdBonusProduct3
        '
        Me.cmdBonusProduct3.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdBonusProduct3.BackColor = System.Drawing.Color.Transparent
        Me.cmdBonusProduct3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.cmdBonusProduct3.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdBonusProduct3.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdBonusProduct3.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdBonusProduct3.ButtonColorB = System.Drawing.Color.FromArgb(255, 128, 128)
        Me.cmdBonusProduct3.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdBonusProduct3.Location = New System.Drawing.Point(243, 3)
        Me.cmdBonusProduct3.Name = "cmdBonusProduct3"
        Me.cmdBonusProduct3.Size = New System.Drawing.Size(120, 54)
        Me.cmdBonusProduct3.TabIndex = 2
        Me.cmdBonusProduct3.UseVisualStyleBackColor = False
        '
        'cmdBonusProduct22
        '
        Me.cmdBonusProduct22.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdBonusProduct22.BackColor = System.Drawing.Color.Transparent
        Me.cmdBonusProduct22.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdBonusProduct22.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdBonusProduct22.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdBonusProduct22.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdBonusProduct22.ButtonColorB = System.Drawing.Color.FromArgb(255, 128, 128)
        Me.cmdBonusProduct22.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdBonusProduct22.Location = New System.Drawing.Point(123, 273)
        Me.cmdBonusProduct22.Name = "cmdBonusProduct22"
        Me.cmdBonusProduct22.Size = New System.Drawing.Size(120, 54)
        Me.cmdBonusProduct22.TabIndex = 21
        Me.cmdBonusProduct22.UseVisualStyleBackColor = False
        '
        'cmdBonusProduct17
        '
        Me.cmdBonusProduct17.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdBonusProduct17.BackColor = System.Drawing.Color.Transparent
        Me.cmdBonusProduct17.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdBonusProduct17.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdBonusProduct17.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdBonusProduct17.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdBonusProduct17.ButtonColorB = System.Drawing.Color.FromArgb(255, 128, 128)
        Me.cmdBonusProduct17.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdBonusProduct17.Location = New System.Drawing.Point(3, 219)
        Me.cmdBonusProduct17.Name = "cmdBonusProduct17"
        Me.cmdBonusProduct17.Size = New System.Drawing.Size(120, 54)
        Me.cmdBonusProduct17.TabIndex = 16
        Me.cmdBonusProduct17.UseVisualStyleBackColor = False
        '
        'cmdBonusProduct7
        '
        Me.cmdBonusProduct7.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdBonusProduct7.BackColor = System.Drawing.Color.Transparent
        Me.cmdBonusProduct7.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdBonusProduct7.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdBonusProduct7.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdBonusProduct7.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdBonusProduct7.ButtonColorB = System.Drawing.Color.FromArgb(255, 128, 128)
        Me.cmdBonusProduct7.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdBonusProduct7.Location = New System.Drawing.Point(243, 57)
        Me.cmdBonusProduct7.Name = "cmdBonusProduct7"
        Me.cmdBonusProduct7.Size = New System.Drawing.Size(120, 54)
        Me.cmdBonusProduct7.TabIndex = 6
        Me.cmdBonusProduct7.UseVisualStyleBackColor = False
        '
        'cmdBonusProduct12
        '
        Me.cmdBonusProduct12.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdBonusProduct12.BackColor = System.Drawing.Color.Transparent
        Me.cmdBonusProduct12.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdBonusProduct12.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdBonusProduct12.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdBonusProduct12.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdBonusProduct12.ButtonColorB = System.Drawing.Color.FromArgb(255, 128, 128)
        Me.cmdBonusProduct12.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdBonusProduct12.Location = New System.Drawing.Point(363, 111)
        Me.cmdBonusProduct12.Name = "cmdBonusProduct12"
        Me.cmdBonusProduct12.Size = New System.Drawing.Size(120, 54)
        Me.cmdBonusProduct12.TabIndex = 11
        Me.cmdBonusProduct12.UseVisualStyleBackColor = False
        '
        'cmdBonusProduct2
        '
        Me.cmdBonusProduct2.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdBonusProduct2.BackColor = System.Drawing.Color.Transparent
        Me.cmdBonusProduct2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.cmdBonusProduct2.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdBonusProduct2.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdBonusProduct2.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdBonusProduct2.ButtonColorB = System.Drawing.Color.FromArgb(255, 128, 128)
        Me.cmdBonusProduct2.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdBonusProduct2.Location = New System.Drawing.Point(123, 3)
        Me.cmdBonusProduct2.Name = "cmdBonusProduct2"
        Me.cmdBonusProduct2.Size = New System.Drawing.Size(120, 54)
        Me.cmdBonusProduct2.TabIndex = 1
        Me.cmdBonusProduct2.UseVisualStyleBackColor = False
        '
        'cmdPreviousBonusProduct
        '
        Me.cmdPreviousBonusProduct.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdPreviousBonusProduct.BackColor = System.Drawing.Color.Transparent
        Me.cmdPreviousBonusProduct.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdPreviousBonusProduct.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdPreviousBonusProduct.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdPreviousBonusProduct.ButtonColorB = System.Drawing.Color.Red
        Me.cmdPreviousBonusProduct.Font = New System.Drawing.Font("Wingdings 3", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.cmdPreviousBonusProduct.ForeColor = System.Drawing.Color.Maroon
        Me.cmdPreviousBonusProduct.Location = New System.Drawing.Point(3, 327)
        Me.cmdPreviousBonusProduct.Name = "cmdPreviousBonusProduct"
        Me.cmdPreviousBonusProduct.Size = New System.Drawing.Size(120, 54)
        Me.cmdPreviousBonusProduct.TabIndex = 26
        Me.cmdPreviousBonusProduct.Text = "á"
        Me.cmdPreviousBonusProduct.UseVisualStyleBackColor = False
        '
        'cmdBonusProduct21
        '
        Me.cmdBonusProduct21.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdBonusProduct21.BackColor = System.Drawing.Color.Transparent
        Me.cmdBonusProduct21.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdBonusProduct21.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdBonusProduct21.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdBonusProduct21.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdBonusProduct21.ButtonColorB = System.Drawing.Color.FromArgb(255, 128, 128)
        Me.cmdBonusProduct21.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdBonusProduct21.Location = New System.Drawing.Point(3, 273)
        Me.cmdBonusProduct21.Name = "cmdBonusProduct21"
        Me.cmdBonusProduct21.Size = New System.Drawing.Size(120, 54)
        Me.cmdBonusProduct21.TabIndex = 20
        Me.cmdBonusProduct21.UseVisualStyleBackColor = False
        '
        'cmdBonusProduct16
        '
        Me.cmdBonusProduct16.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdBonusProduct16.BackColor = System.Drawing.Color.Transparent
        Me.cmdBonusProduct16.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdBonusProduct16.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdBonusProduct16.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdBonusProduct16.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdBonusProduct16.ButtonColorB = System.Drawing.Color.FromArgb(255, 128, 128)
        Me.cmdBonusProduct16.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdBonusProduct16.Location = New System.Drawing.Point(363, 165)
        Me.cmdBonusProduct16.Name = "cmdBonusProduct16"
        Me.cmdBonusProduct16.Size = New System.Drawing.Size(120, 54)
        Me.cmdBonusProduct16.TabIndex = 15
        Me.cmdBonusProduct16.UseVisualStyleBackColor = False
        '
        'cmdBonusProduct6
        '
        Me.cmdBonusProduct6.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdBonusProduct6.BackColor = System.Drawing.Color.Transparent
        Me.cmdBonusProduct6.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.cmdBonusProduct6.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdBonusProduct6.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdBonusProduct6.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdBonusProduct6.ButtonColorB = System.Drawing.Color.FromArgb(255, 128, 128)
        Me.cmdBonusProduct6.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdBonusProduct6.Location = New System.Drawing.Point(123, 57)
        Me.cmdBonusProduct6.Name = "cmdBonusProduct6"
        Me.cmdBonusProduct6.Size = New System.Drawing.Size(120, 54)
        Me.cmdBonusProduct6.TabIndex = 5
        Me.cmdBonusProduct6.UseVisualStyleBackColor = False
        '
        'cmdBonusProduct11
        '
        Me.cmdBonusProduct11.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdBonusProduct11.BackColor = System.Drawing.Color.Transparent
        Me.cmdBonusProduct11.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.cmdBonusProduct11.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdBonusProduct11.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdBonusProduct11.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdBonusProduct11.ButtonColorB = System.Drawing.Color.FromArgb(255, 128, 128)
        Me.cmdBonusProduct11.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdBonusProduct11.Location = New System.Drawing.Point(243, 111)
        Me.cmdBonusProduct11.Name = "cmdBonusProduct11"
        Me.cmdBonusProduct11.Size = New System.Drawing.Size(120, 54)
        Me.cmdBonusProduct11.TabIndex = 10
        Me.cmdBonusProduct11.UseVisualStyleBackColor = False
        '
        'cmdBonusProduct1
        '
        Me.cmdBonusProduct1.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdBonusProduct1.BackColor = System.Drawing.Color.Transparent
        Me.cmdBonusProduct1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.cmdBonusProduct1.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdBonusProduct1.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdBonusProduct1.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdBonusProduct1.ButtonColorB = System.Drawing.Color.FromArgb(255, 128, 128)
        Me.cmdBonusProduct1.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdBonusProduct1.Location = New System.Drawing.Point(3, 3)
        Me.cmdBonusProduct1.Name = "cmdBonusProduct1"
        Me.cmdBonusProduct1.Size = New System.Drawing.Size(120, 54)
        Me.cmdBonusProduct1.TabIndex = 0
        Me.cmdBonusProduct1.UseVisualStyleBackColor = False
        '
        'frmBonusProduct
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(995, 653)
        Me.Controls.Add(Me.txtAmountLeft)
        Me.Controls.Add(Me.lblAmountLeft)
        Me.Controls.Add(Me.pnlBonusProductDept)
        Me.Controls.Add(Me.xptAddBonusProduct)
        Me.Controls.Add(Me.pnlBonusProduct)
        Me.Controls.Add(Me.pnlHeader)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmBonusProduct"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "เลือกสินค้าที่แถมหรือแลกซื้อ"
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        CType(Me.picHeader, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBonusProductDept.ResumeLayout(False)
        CType(Me.xptAddBonusProduct, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlBonusProduct.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
