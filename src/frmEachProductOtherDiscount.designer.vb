<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEachProductOtherDiscount
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblTotalPrice As System.Windows.Forms.Label
    Friend WithEvents cmdKeyPadPoint As MyXPButton.MyXPButton
    Friend WithEvents lblSalePrice As System.Windows.Forms.Label
    Friend WithEvents lblEachOtherDiscount As System.Windows.Forms.Label
    Friend WithEvents lblOtherDiscount As System.Windows.Forms.Label
    Friend WithEvents txtTotalPrice As System.Windows.Forms.TextBox
    Friend WithEvents txtOtherDiscount As System.Windows.Forms.TextBox
    Friend WithEvents txtEachOtherDiscount As System.Windows.Forms.TextBox
    Friend WithEvents txtSalePrice As System.Windows.Forms.TextBox
    Friend WithEvents grbEachProductOtherDiscount As System.Windows.Forms.GroupBox
    Friend WithEvents pnlHeader As ExtendedDotNET.Controls.Panels.Panel
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents cmdClearDiscount As MyXPButton.MyXPButton
    Friend WithEvents lblOtherAmountBaht As System.Windows.Forms.Label
    Friend WithEvents lblOtherPercent As System.Windows.Forms.Label
    Friend WithEvents txtOtherAmountDiscount As System.Windows.Forms.TextBox
    Friend WithEvents txtOtherPercentDiscount As System.Windows.Forms.TextBox
    Friend WithEvents cmdOtherAmountDiscount As MyXPButton.MyXPButton
    Friend WithEvents cmdOtherPercentDiscount As MyXPButton.MyXPButton
    Friend WithEvents cmdCalculateOtherDiscount As MyXPButton.MyXPButton
    Friend WithEvents cmdCancel As MyXPButton.MyXPButton
    Friend WithEvents picHeader As System.Windows.Forms.PictureBox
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEachProductOtherDiscount))
        Me.lblTotalPrice = New System.Windows.Forms.Label
        Me.pnlHeader = New ExtendedDotNET.Controls.Panels.Panel
        Me.picHeader = New System.Windows.Forms.PictureBox
        Me.cmdCancel = New MyXPButton.MyXPButton
        Me.lblHeader = New System.Windows.Forms.Label
        Me.cmdClearDiscount = New MyXPButton.MyXPButton
        Me.lblOtherAmountBaht = New System.Windows.Forms.Label
        Me.lblOtherPercent = New System.Windows.Forms.Label
        Me.txtOtherAmountDiscount = New System.Windows.Forms.TextBox
        Me.txtOtherPercentDiscount = New System.Windows.Forms.TextBox
        Me.cmdOtherAmountDiscount = New MyXPButton.MyXPButton
        Me.cmdOtherPercentDiscount = New MyXPButton.MyXPButton
        Me.cmdCalculateOtherDiscount = New MyXPButton.MyXPButton
        Me.pnlKeyPad = New System.Windows.Forms.Panel
        Me.cmdKeyPadPoint = New MyXPButton.MyXPButton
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
        Me.lblSalePrice = New System.Windows.Forms.Label
        Me.lblEachOtherDiscount = New System.Windows.Forms.Label
        Me.lblOtherDiscount = New System.Windows.Forms.Label
        Me.txtTotalPrice = New System.Windows.Forms.TextBox
        Me.txtOtherDiscount = New System.Windows.Forms.TextBox
        Me.txtEachOtherDiscount = New System.Windows.Forms.TextBox
        Me.txtSalePrice = New System.Windows.Forms.TextBox
        Me.grbEachProductOtherDiscount = New System.Windows.Forms.GroupBox
        Me.pnlHeader.SuspendLayout()
        CType(Me.picHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlKeyPad.SuspendLayout()
        Me.grbEachProductOtherDiscount.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblTotalPrice
        '
        Me.lblTotalPrice.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotalPrice.ForeColor = System.Drawing.Color.Navy
        Me.lblTotalPrice.Location = New System.Drawing.Point(28, 92)
        Me.lblTotalPrice.Name = "lblTotalPrice"
        Me.lblTotalPrice.Size = New System.Drawing.Size(150, 24)
        Me.lblTotalPrice.TabIndex = 11
        Me.lblTotalPrice.Text = "ราคารวม"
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
        Me.pnlHeader.Size = New System.Drawing.Size(657, 67)
        Me.pnlHeader.Style = ExtendedDotNET.Controls.BorderStyle.Office2003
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
        Me.cmdCancel.BtnStyle = MyXPButton.emunType.XPStyle.SilverMode
        Me.cmdCancel.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdCancel.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.Color.Maroon
        Me.cmdCancel.Location = New System.Drawing.Point(540, 12)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(100, 43)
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
        Me.lblHeader.Location = New System.Drawing.Point(71, 14)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(132, 38)
        Me.lblHeader.TabIndex = 3
        Me.lblHeader.Text = "ส่วนลดอื่น ๆ"
        '
        'cmdClearDiscount
        '
        Me.cmdClearDiscount.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdClearDiscount.BackColor = System.Drawing.Color.Transparent
        Me.cmdClearDiscount.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdClearDiscount.BtnStyle = MyXPButton.emunType.XPStyle.OliveMode
        Me.cmdClearDiscount.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdClearDiscount.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdClearDiscount.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClearDiscount.ForeColor = System.Drawing.Color.Navy
        Me.cmdClearDiscount.Image = CType(resources.GetObject("cmdClearDiscount.Image"), System.Drawing.Image)
        Me.cmdClearDiscount.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdClearDiscount.Location = New System.Drawing.Point(8, 131)
        Me.cmdClearDiscount.Name = "cmdClearDiscount"
        Me.cmdClearDiscount.Size = New System.Drawing.Size(138, 54)
        Me.cmdClearDiscount.TabIndex = 4
        Me.cmdClearDiscount.Text = "ล้างส่วนลด"
        Me.cmdClearDiscount.UseVisualStyleBackColor = False
        '
        'lblOtherAmountBaht
        '
        Me.lblOtherAmountBaht.AutoSize = True
        Me.lblOtherAmountBaht.BackColor = System.Drawing.Color.Transparent
        Me.lblOtherAmountBaht.Font = New System.Drawing.Font("Browallia New", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblOtherAmountBaht.ForeColor = System.Drawing.Color.Navy
        Me.lblOtherAmountBaht.Location = New System.Drawing.Point(331, 82)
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
        Me.lblOtherPercent.Location = New System.Drawing.Point(335, 30)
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
        Me.txtOtherAmountDiscount.Location = New System.Drawing.Point(177, 82)
        Me.txtOtherAmountDiscount.MaxLength = 20
        Me.txtOtherAmountDiscount.Name = "txtOtherAmountDiscount"
        Me.txtOtherAmountDiscount.Size = New System.Drawing.Size(152, 30)
        Me.txtOtherAmountDiscount.TabIndex = 3
        Me.txtOtherAmountDiscount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'txtOtherPercentDiscount
        '
        Me.txtOtherPercentDiscount.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtOtherPercentDiscount.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtOtherPercentDiscount.Location = New System.Drawing.Point(177, 30)
        Me.txtOtherPercentDiscount.MaxLength = 3
        Me.txtOtherPercentDiscount.Name = "txtOtherPercentDiscount"
        Me.txtOtherPercentDiscount.Size = New System.Drawing.Size(152, 30)
        Me.txtOtherPercentDiscount.TabIndex = 1
        Me.txtOtherPercentDiscount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdOtherAmountDiscount
        '
        Me.cmdOtherAmountDiscount.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdOtherAmountDiscount.BackColor = System.Drawing.Color.Transparent
        Me.cmdOtherAmountDiscount.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdOtherAmountDiscount.BtnStyle = MyXPButton.emunType.XPStyle.OliveMode
        Me.cmdOtherAmountDiscount.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdOtherAmountDiscount.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.cmdOtherAmountDiscount.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOtherAmountDiscount.ForeColor = System.Drawing.Color.Navy
        Me.cmdOtherAmountDiscount.Image = CType(resources.GetObject("cmdOtherAmountDiscount.Image"), System.Drawing.Image)
        Me.cmdOtherAmountDiscount.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdOtherAmountDiscount.Location = New System.Drawing.Point(7, 74)
        Me.cmdOtherAmountDiscount.Name = "cmdOtherAmountDiscount"
        Me.cmdOtherAmountDiscount.Size = New System.Drawing.Size(139, 46)
        Me.cmdOtherAmountDiscount.TabIndex = 2
        Me.cmdOtherAmountDiscount.Text = "ลดเป็นราคา"
        Me.cmdOtherAmountDiscount.UseVisualStyleBackColor = False
        '
        'cmdOtherPercentDiscount
        '
        Me.cmdOtherPercentDiscount.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdOtherPercentDiscount.BackColor = System.Drawing.Color.Transparent
        Me.cmdOtherPercentDiscount.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdOtherPercentDiscount.BtnStyle = MyXPButton.emunType.XPStyle.OliveMode
        Me.cmdOtherPercentDiscount.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdOtherPercentDiscount.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdOtherPercentDiscount.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdOtherPercentDiscount.ForeColor = System.Drawing.Color.Navy
        Me.cmdOtherPercentDiscount.Image = CType(resources.GetObject("cmdOtherPercentDiscount.Image"), System.Drawing.Image)
        Me.cmdOtherPercentDiscount.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdOtherPercentDiscount.Location = New System.Drawing.Point(7, 22)
        Me.cmdOtherPercentDiscount.Name = "cmdOtherPercentDiscount"
        Me.cmdOtherPercentDiscount.Size = New System.Drawing.Size(139, 46)
        Me.cmdOtherPercentDiscount.TabIndex = 0
        Me.cmdOtherPercentDiscount.Text = "ลดเป็น %"
        Me.cmdOtherPercentDiscount.UseVisualStyleBackColor = False
        '
        'cmdCalculateOtherDiscount
        '
        Me.cmdCalculateOtherDiscount.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdCalculateOtherDiscount.BackColor = System.Drawing.Color.Transparent
        Me.cmdCalculateOtherDiscount.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdCalculateOtherDiscount.BtnStyle = MyXPButton.emunType.XPStyle.OliveMode
        Me.cmdCalculateOtherDiscount.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdCalculateOtherDiscount.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdCalculateOtherDiscount.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCalculateOtherDiscount.ForeColor = System.Drawing.Color.Navy
        Me.cmdCalculateOtherDiscount.Image = CType(resources.GetObject("cmdCalculateOtherDiscount.Image"), System.Drawing.Image)
        Me.cmdCalculateOtherDiscount.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdCalculateOtherDiscount.Location = New System.Drawing.Point(177, 132)
        Me.cmdCalculateOtherDiscount.Name = "cmdCalculateOtherDiscount"
        Me.cmdCalculateOtherDiscount.Size = New System.Drawing.Size(138, 53)
        Me.cmdCalculateOtherDiscount.TabIndex = 5
        Me.cmdCalculateOtherDiscount.Text = "คำนวณส่วนลด"
        Me.cmdCalculateOtherDiscount.UseVisualStyleBackColor = False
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
        Me.pnlKeyPad.Location = New System.Drawing.Point(394, 30)
        Me.pnlKeyPad.Name = "pnlKeyPad"
        Me.pnlKeyPad.Size = New System.Drawing.Size(247, 150)
        Me.pnlKeyPad.TabIndex = 6
        '
        'cmdKeyPadPoint
        '
        Me.cmdKeyPadPoint.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdKeyPadPoint.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdKeyPadPoint.BtnStyle = MyXPButton.emunType.XPStyle.OliveMode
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
        Me.cmdKeyPadSeven.BtnStyle = MyXPButton.emunType.XPStyle.OliveMode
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
        Me.cmdKeyPadClear.BtnStyle = MyXPButton.emunType.XPStyle.OliveMode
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
        Me.cmdKeyPadSix.BtnStyle = MyXPButton.emunType.XPStyle.OliveMode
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
        Me.cmdKeyPadBack.BtnStyle = MyXPButton.emunType.XPStyle.OliveMode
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
        Me.cmdKeyPadEight.BtnStyle = MyXPButton.emunType.XPStyle.OliveMode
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
        Me.cmdKeyPadZero.BtnStyle = MyXPButton.emunType.XPStyle.OliveMode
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
        Me.cmdKeyPadOne.BtnStyle = MyXPButton.emunType.XPStyle.OliveMode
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
        Me.cmdKeyPadFive.BtnStyle = MyXPButton.emunType.XPStyle.OliveMode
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
        Me.cmdKeyPadNine.BtnStyle = MyXPButton.emunType.XPStyle.OliveMode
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
        Me.cmdKeyPadThree.BtnStyle = MyXPButton.emunType.XPStyle.OliveMode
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
        Me.cmdKeyPadTwo.BtnStyle = MyXPButton.emunType.XPStyle.OliveMode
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
        Me.cmdKeyPadFour.BtnStyle = MyXPButton.emunType.XPStyle.OliveMode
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
        'lblSalePrice
        '
        Me.lblSalePrice.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblSalePrice.ForeColor = System.Drawing.Color.Navy
        Me.lblSalePrice.Location = New System.Drawing.Point(28, 420)
        Me.lblSalePrice.Name = "lblSalePrice"
        Me.lblSalePrice.Size = New System.Drawing.Size(150, 24)
        Me.lblSalePrice.TabIndex = 101
        Me.lblSalePrice.Text = "ราคาขายจริง"
        '
        'lblEachOtherDiscount
        '
        Me.lblEachOtherDiscount.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblEachOtherDiscount.ForeColor = System.Drawing.Color.Navy
        Me.lblEachOtherDiscount.Location = New System.Drawing.Point(28, 373)
        Me.lblEachOtherDiscount.Name = "lblEachOtherDiscount"
        Me.lblEachOtherDiscount.Size = New System.Drawing.Size(150, 24)
        Me.lblEachOtherDiscount.TabIndex = 103
        Me.lblEachOtherDiscount.Text = "ส่วนลดพิเศษ"
        '
        'lblOtherDiscount
        '
        Me.lblOtherDiscount.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOtherDiscount.ForeColor = System.Drawing.Color.Navy
        Me.lblOtherDiscount.Location = New System.Drawing.Point(28, 138)
        Me.lblOtherDiscount.Name = "lblOtherDiscount"
        Me.lblOtherDiscount.Size = New System.Drawing.Size(150, 24)
        Me.lblOtherDiscount.TabIndex = 105
        Me.lblOtherDiscount.Text = "ส่วนลดต่าง ๆ"
        '
        'txtTotalPrice
        '
        Me.txtTotalPrice.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtTotalPrice.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtTotalPrice.Location = New System.Drawing.Point(184, 86)
        Me.txtTotalPrice.MaxLength = 3
        Me.txtTotalPrice.Name = "txtTotalPrice"
        Me.txtTotalPrice.ReadOnly = True
        Me.txtTotalPrice.Size = New System.Drawing.Size(152, 30)
        Me.txtTotalPrice.TabIndex = 1
        Me.txtTotalPrice.Text = "10,000,000.00"
        Me.txtTotalPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtOtherDiscount
        '
        Me.txtOtherDiscount.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtOtherDiscount.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtOtherDiscount.Location = New System.Drawing.Point(184, 132)
        Me.txtOtherDiscount.MaxLength = 3
        Me.txtOtherDiscount.Name = "txtOtherDiscount"
        Me.txtOtherDiscount.ReadOnly = True
        Me.txtOtherDiscount.Size = New System.Drawing.Size(152, 30)
        Me.txtOtherDiscount.TabIndex = 2
        Me.txtOtherDiscount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtEachOtherDiscount
        '
        Me.txtEachOtherDiscount.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtEachOtherDiscount.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtEachOtherDiscount.Location = New System.Drawing.Point(184, 367)
        Me.txtEachOtherDiscount.MaxLength = 3
        Me.txtEachOtherDiscount.Name = "txtEachOtherDiscount"
        Me.txtEachOtherDiscount.ReadOnly = True
        Me.txtEachOtherDiscount.Size = New System.Drawing.Size(152, 30)
        Me.txtEachOtherDiscount.TabIndex = 4
        Me.txtEachOtherDiscount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtSalePrice
        '
        Me.txtSalePrice.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtSalePrice.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtSalePrice.Location = New System.Drawing.Point(184, 414)
        Me.txtSalePrice.MaxLength = 3
        Me.txtSalePrice.Name = "txtSalePrice"
        Me.txtSalePrice.ReadOnly = True
        Me.txtSalePrice.Size = New System.Drawing.Size(152, 30)
        Me.txtSalePrice.TabIndex = 5
        Me.txtSalePrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'grbEachProductOtherDiscount
        '
        Me.grbEachProductOtherDiscount.Controls.Add(Me.cmdOtherPercentDiscount)
        Me.grbEachProductOtherDiscount.Controls.Add(Me.cmdOtherAmountDiscount)
        Me.grbEachProductOtherDiscount.Controls.Add(Me.txtOtherPercentDiscount)
        Me.grbEachProductOtherDiscount.Controls.Add(Me.txtOtherAmountDiscount)
        Me.grbEachProductOtherDiscount.Controls.Add(Me.lblOtherPercent)
        Me.grbEachProductOtherDiscount.Controls.Add(Me.lblOtherAmountBaht)
        Me.grbEachProductOtherDiscount.Controls.Add(Me.cmdClearDiscount)
        Me.grbEachProductOtherDiscount.Controls.Add(Me.pnlKeyPad)
        Me.grbEachProductOtherDiscount.Controls.Add(Me.cmdCalculateOtherDiscount)
        Me.grbEachProductOtherDiscount.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.grbEachProductOtherDiscount.Location = New System.Drawing.Point(7, 166)
        Me.grbEachProductOtherDiscount.Name = "grbEachProductOtherDiscount"
        Me.grbEachProductOtherDiscount.Size = New System.Drawing.Size(646, 191)
        Me.grbEachProductOtherDiscount.TabIndex = 3
        Me.grbEachProductOtherDiscount.TabStop = False
        Me.grbEachProductOtherDiscount.Text = "ส่วนลดพิเศษ"
        '
        'frmEachProductOtherDiscount
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(9, 23)
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(657, 466)
        Me.Controls.Add(Me.grbEachProductOtherDiscount)
        Me.Controls.Add(Me.txtSalePrice)
        Me.Controls.Add(Me.txtEachOtherDiscount)
        Me.Controls.Add(Me.txtOtherDiscount)
        Me.Controls.Add(Me.txtTotalPrice)
        Me.Controls.Add(Me.lblOtherDiscount)
        Me.Controls.Add(Me.lblEachOtherDiscount)
        Me.Controls.Add(Me.lblSalePrice)
        Me.Controls.Add(Me.pnlHeader)
        Me.Controls.Add(Me.lblTotalPrice)
        Me.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEachProductOtherDiscount"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ส่วนลดอื่น ๆ"
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        CType(Me.picHeader, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlKeyPad.ResumeLayout(False)
        Me.grbEachProductOtherDiscount.ResumeLayout(False)
        Me.grbEachProductOtherDiscount.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
