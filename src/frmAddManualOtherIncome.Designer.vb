<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddManualOtherIncome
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

    Friend WithEvents grbAddOtherIncome As System.Windows.Forms.GroupBox
    Friend WithEvents pnlOtherIncome As System.Windows.Forms.Panel
    Friend WithEvents lblOtherIncomeHeader As System.Windows.Forms.Label
    Friend WithEvents pnlHeader As ExtendedDotNET.Controls.Panels.Panel
    Friend WithEvents cmdClose As MyXPButton.MyXPButton
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents txtOtherIncomeTotalPrice As System.Windows.Forms.Label
    Friend WithEvents lblOtherIncomeTotalPrice As System.Windows.Forms.Label
    Friend WithEvents cmdOtherIncome1 As MyXPButton.MyXPButton
    Friend WithEvents cmdNextOtherIncome As MyXPButton.MyXPButton
    Friend WithEvents cmdOtherIncome2 As MyXPButton.MyXPButton
    Friend WithEvents cmdPreviousOtherIncome As MyXPButton.MyXPButton
    Friend WithEvents cmdOtherIncome6 As MyXPButton.MyXPButton
    Friend WithEvents cmdOtherIncome5 As MyXPButton.MyXPButton
    Friend WithEvents cmdOtherIncome3 As MyXPButton.MyXPButton
    Friend WithEvents xptDisplayOtherIncomeDetail As XPTable.Models.Table
    Friend WithEvents cmlOtherIncomeOrder As XPTable.Models.ColumnModel
    Friend WithEvents tmlOtherIncomeOrder As XPTable.Models.TableModel
    Friend WithEvents cmdOtherIncome4 As MyXPButton.MyXPButton
    Friend WithEvents txtColOtherIncome As XPTable.Models.TextColumn
    Friend WithEvents txtColOtherIncomePrice As XPTable.Models.TextColumn
    Friend WithEvents cmdColDelete As XPTable.Models.ButtonColumn
    Friend WithEvents txtColOhterIncomeAmount As XPTable.Models.TextColumn
    Friend WithEvents pnlNumberKeyPad As System.Windows.Forms.Panel
    Friend WithEvents txtAddAmount As System.Windows.Forms.TextBox
    Friend WithEvents lblAddAmount As System.Windows.Forms.Label
    Friend WithEvents cmdKeyPadSeven As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadClear As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadSix As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadEight As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadZero As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadOne As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadFive As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadNine As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadThree As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadTwo As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadFour As MyXPButton.MyXPButton
    Friend WithEvents txtColNo As XPTable.Models.TextColumn

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.grbAddOtherIncome = New System.Windows.Forms.GroupBox
        Me.pnlNumberKeyPad = New System.Windows.Forms.Panel
        Me.txtAddAmount = New System.Windows.Forms.TextBox
        Me.lblAddAmount = New System.Windows.Forms.Label
        Me.cmdKeyPadSeven = New MyXPButton.MyXPButton
        Me.cmdKeyPadClear = New MyXPButton.MyXPButton
        Me.cmdKeyPadSix = New MyXPButton.MyXPButton
        Me.cmdKeyPadEight = New MyXPButton.MyXPButton
        Me.cmdKeyPadZero = New MyXPButton.MyXPButton
        Me.cmdKeyPadOne = New MyXPButton.MyXPButton
        Me.cmdKeyPadFive = New MyXPButton.MyXPButton
        Me.cmdKeyPadNine = New MyXPButton.MyXPButton
        Me.cmdKeyPadThree = New MyXPButton.MyXPButton
        Me.cmdKeyPadTwo = New MyXPButton.MyXPButton
        Me.cmdKeyPadFour = New MyXPButton.MyXPButton
        Me.xptDisplayOtherIncomeDetail = New XPTable.Models.Table
        Me.cmlOtherIncomeOrder = New XPTable.Models.ColumnModel
        Me.txtColNo = New XPTable.Models.TextColumn
        Me.txtColOtherIncome = New XPTable.Models.TextColumn
        Me.txtColOhterIncomeAmount = New XPTable.Models.TextColumn
        Me.txtColOtherIncomePrice = New XPTable.Models.TextColumn
        Me.cmdColDelete = New XPTable.Models.ButtonColumn
        Me.tmlOtherIncomeOrder = New XPTable.Models.TableModel
        Me.txtOtherIncomeTotalPrice = New System.Windows.Forms.Label
        Me.pnlOtherIncome = New System.Windows.Forms.Panel
        Me.cmdOtherIncome1 = New MyXPButton.MyXPButton
        Me.cmdNextOtherIncome = New MyXPButton.MyXPButton
        Me.cmdOtherIncome2 = New MyXPButton.MyXPButton
        Me.cmdPreviousOtherIncome = New MyXPButton.MyXPButton
        Me.cmdOtherIncome6 = New MyXPButton.MyXPButton
        Me.cmdOtherIncome5 = New MyXPButton.MyXPButton
        Me.cmdOtherIncome3 = New MyXPButton.MyXPButton
        Me.cmdOtherIncome4 = New MyXPButton.MyXPButton
        Me.lblOtherIncomeTotalPrice = New System.Windows.Forms.Label
        Me.lblOtherIncomeHeader = New System.Windows.Forms.Label
        Me.pnlHeader = New ExtendedDotNET.Controls.Panels.Panel
        Me.cmdClose = New MyXPButton.MyXPButton
        Me.lblHeader = New System.Windows.Forms.Label
        Me.grbAddOtherIncome.SuspendLayout()
        Me.pnlNumberKeyPad.SuspendLayout()
        CType(Me.xptDisplayOtherIncomeDetail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlOtherIncome.SuspendLayout()
        Me.pnlHeader.SuspendLayout()
        Me.SuspendLayout()
        '
        'grbAddOtherIncome
        '
        Me.grbAddOtherIncome.Controls.Add(Me.pnlNumberKeyPad)
        Me.grbAddOtherIncome.Controls.Add(Me.xptDisplayOtherIncomeDetail)
        Me.grbAddOtherIncome.Controls.Add(Me.txtOtherIncomeTotalPrice)
        Me.grbAddOtherIncome.Controls.Add(Me.pnlOtherIncome)
        Me.grbAddOtherIncome.Controls.Add(Me.lblOtherIncomeTotalPrice)
        Me.grbAddOtherIncome.Controls.Add(Me.lblOtherIncomeHeader)
        Me.grbAddOtherIncome.Location = New System.Drawing.Point(6, 73)
        Me.grbAddOtherIncome.Name = "grbAddOtherIncome"
        Me.grbAddOtherIncome.Size = New System.Drawing.Size(883, 481)
        Me.grbAddOtherIncome.TabIndex = 0
        Me.grbAddOtherIncome.TabStop = False
        '
        'pnlNumberKeyPad
        '
        Me.pnlNumberKeyPad.Controls.Add(Me.txtAddAmount)
        Me.pnlNumberKeyPad.Controls.Add(Me.lblAddAmount)
        Me.pnlNumberKeyPad.Controls.Add(Me.cmdKeyPadSeven)
        Me.pnlNumberKeyPad.Controls.Add(Me.cmdKeyPadClear)
        Me.pnlNumberKeyPad.Controls.Add(Me.cmdKeyPadSix)
        Me.pnlNumberKeyPad.Controls.Add(Me.cmdKeyPadEight)
        Me.pnlNumberKeyPad.Controls.Add(Me.cmdKeyPadZero)
        Me.pnlNumberKeyPad.Controls.Add(Me.cmdKeyPadOne)
        Me.pnlNumberKeyPad.Controls.Add(Me.cmdKeyPadFive)
        Me.pnlNumberKeyPad.Controls.Add(Me.cmdKeyPadNine)
        Me.pnlNumberKeyPad.Controls.Add(Me.cmdKeyPadThree)
        Me.pnlNumberKeyPad.Controls.Add(Me.cmdKeyPadTwo)
        Me.pnlNumberKeyPad.Controls.Add(Me.cmdKeyPadFour)
        Me.pnlNumberKeyPad.Location = New System.Drawing.Point(20, 152)
        Me.pnlNumberKeyPad.Name = "pnlNumberKeyPad"
        Me.pnlNumberKeyPad.Size = New System.Drawing.Size(721, 70)
        Me.pnlNumberKeyPad.TabIndex = 114
        '
        'txtAddAmount
        '
        Me.txtAddAmount.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtAddAmount.Location = New System.Drawing.Point(21, 28)
        Me.txtAddAmount.MaxLength = 3
        Me.txtAddAmount.Name = "txtAddAmount"
        Me.txtAddAmount.Size = New System.Drawing.Size(68, 26)
        Me.txtAddAmount.TabIndex = 116
        Me.txtAddAmount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblAddAmount
        '
        Me.lblAddAmount.AutoSize = True
        Me.lblAddAmount.BackColor = System.Drawing.Color.Transparent
        Me.lblAddAmount.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblAddAmount.ForeColor = System.Drawing.Color.Navy
        Me.lblAddAmount.Location = New System.Drawing.Point(27, 7)
        Me.lblAddAmount.Name = "lblAddAmount"
        Me.lblAddAmount.Size = New System.Drawing.Size(53, 18)
        Me.lblAddAmount.TabIndex = 115
        Me.lblAddAmount.Text = "จำนวน"
        Me.lblAddAmount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cmdKeyPadSeven
        '
        Me.cmdKeyPadSeven.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdKeyPadSeven.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdKeyPadSeven.BtnStyle = MyXPButton.emunType.XPStyle.Standard
        Me.cmdKeyPadSeven.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdKeyPadSeven.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdKeyPadSeven.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdKeyPadSeven.ForeColor = System.Drawing.Color.Black
        Me.cmdKeyPadSeven.Location = New System.Drawing.Point(440, 7)
        Me.cmdKeyPadSeven.Name = "cmdKeyPadSeven"
        Me.cmdKeyPadSeven.Size = New System.Drawing.Size(56, 56)
        Me.cmdKeyPadSeven.TabIndex = 6
        Me.cmdKeyPadSeven.Text = "7"
        Me.cmdKeyPadSeven.UseVisualStyleBackColor = True
        '
        'cmdKeyPadClear
        '
        Me.cmdKeyPadClear.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdKeyPadClear.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdKeyPadClear.BtnStyle = MyXPButton.emunType.XPStyle.Standard
        Me.cmdKeyPadClear.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdKeyPadClear.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdKeyPadClear.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdKeyPadClear.ForeColor = System.Drawing.Color.Black
        Me.cmdKeyPadClear.Location = New System.Drawing.Point(660, 7)
        Me.cmdKeyPadClear.Name = "cmdKeyPadClear"
        Me.cmdKeyPadClear.Size = New System.Drawing.Size(56, 56)
        Me.cmdKeyPadClear.TabIndex = 11
        Me.cmdKeyPadClear.Text = "C"
        Me.cmdKeyPadClear.UseVisualStyleBackColor = True
        '
        'cmdKeyPadSix
        '
        Me.cmdKeyPadSix.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdKeyPadSix.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdKeyPadSix.BtnStyle = MyXPButton.emunType.XPStyle.Standard
        Me.cmdKeyPadSix.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdKeyPadSix.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdKeyPadSix.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdKeyPadSix.ForeColor = System.Drawing.Color.Black
        Me.cmdKeyPadSix.Location = New System.Drawing.Point(385, 7)
        Me.cmdKeyPadSix.Name = "cmdKeyPadSix"
        Me.cmdKeyPadSix.Size = New System.Drawing.Size(56, 56)
        Me.cmdKeyPadSix.TabIndex = 5
        Me.cmdKeyPadSix.Text = "6"
        Me.cmdKeyPadSix.UseVisualStyleBackColor = True
        '
        'cmdKeyPadEight
        '
        Me.cmdKeyPadEight.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdKeyPadEight.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdKeyPadEight.BtnStyle = MyXPButton.emunType.XPStyle.Standard
        Me.cmdKeyPadEight.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdKeyPadEight.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdKeyPadEight.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdKeyPadEight.ForeColor = System.Drawing.Color.Black
        Me.cmdKeyPadEight.Location = New System.Drawing.Point(495, 7)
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
        Me.cmdKeyPadZero.BtnStyle = MyXPButton.emunType.XPStyle.Standard
        Me.cmdKeyPadZero.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdKeyPadZero.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdKeyPadZero.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdKeyPadZero.ForeColor = System.Drawing.Color.Black
        Me.cmdKeyPadZero.Location = New System.Drawing.Point(605, 7)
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
        Me.cmdKeyPadOne.BtnStyle = MyXPButton.emunType.XPStyle.Standard
        Me.cmdKeyPadOne.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdKeyPadOne.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdKeyPadOne.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdKeyPadOne.ForeColor = System.Drawing.Color.Black
        Me.cmdKeyPadOne.Location = New System.Drawing.Point(110, 7)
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
        Me.cmdKeyPadFive.BtnStyle = MyXPButton.emunType.XPStyle.Standard
        Me.cmdKeyPadFive.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdKeyPadFive.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdKeyPadFive.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdKeyPadFive.ForeColor = System.Drawing.Color.Black
        Me.cmdKeyPadFive.Location = New System.Drawing.Point(330, 7)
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
        Me.cmdKeyPadNine.BtnStyle = MyXPButton.emunType.XPStyle.Standard
        Me.cmdKeyPadNine.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdKeyPadNine.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdKeyPadNine.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdKeyPadNine.ForeColor = System.Drawing.Color.Black
        Me.cmdKeyPadNine.Location = New System.Drawing.Point(550, 7)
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
        Me.cmdKeyPadThree.BtnStyle = MyXPButton.emunType.XPStyle.Standard
        Me.cmdKeyPadThree.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdKeyPadThree.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdKeyPadThree.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdKeyPadThree.ForeColor = System.Drawing.Color.Black
        Me.cmdKeyPadThree.Location = New System.Drawing.Point(220, 7)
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
        Me.cmdKeyPadTwo.BtnStyle = MyXPButton.emunType.XPStyle.Standard
        Me.cmdKeyPadTwo.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdKeyPadTwo.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdKeyPadTwo.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdKeyPadTwo.ForeColor = System.Drawing.Color.Black
        Me.cmdKeyPadTwo.Location = New System.Drawing.Point(165, 7)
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
        Me.cmdKeyPadFour.BtnStyle = MyXPButton.emunType.XPStyle.Standard
        Me.cmdKeyPadFour.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdKeyPadFour.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cmdKeyPadFour.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdKeyPadFour.ForeColor = System.Drawing.Color.Black
        Me.cmdKeyPadFour.Location = New System.Drawing.Point(275, 7)
        Me.cmdKeyPadFour.Name = "cmdKeyPadFour"
        Me.cmdKeyPadFour.Size = New System.Drawing.Size(56, 56)
        Me.cmdKeyPadFour.TabIndex = 3
        Me.cmdKeyPadFour.Text = "4"
        Me.cmdKeyPadFour.UseVisualStyleBackColor = True
        '
        'xptDisplayOtherIncomeDetail
        '
        Me.xptDisplayOtherIncomeDetail.AlternatingRowColor = System.Drawing.Color.AliceBlue
        Me.xptDisplayOtherIncomeDetail.ColumnModel = Me.cmlOtherIncomeOrder
        Me.xptDisplayOtherIncomeDetail.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xptDisplayOtherIncomeDetail.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.xptDisplayOtherIncomeDetail.FullRowSelect = True
        Me.xptDisplayOtherIncomeDetail.GridColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.xptDisplayOtherIncomeDetail.GridLines = XPTable.Models.GridLines.Both
        Me.xptDisplayOtherIncomeDetail.GridLineStyle = XPTable.Models.GridLineStyle.Dash
        Me.xptDisplayOtherIncomeDetail.HeaderFont = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xptDisplayOtherIncomeDetail.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.xptDisplayOtherIncomeDetail.Location = New System.Drawing.Point(13, 253)
        Me.xptDisplayOtherIncomeDetail.Name = "xptDisplayOtherIncomeDetail"
        Me.xptDisplayOtherIncomeDetail.NoItemsText = ""
        Me.xptDisplayOtherIncomeDetail.Size = New System.Drawing.Size(857, 187)
        Me.xptDisplayOtherIncomeDetail.TabIndex = 100
        Me.xptDisplayOtherIncomeDetail.TableModel = Me.tmlOtherIncomeOrder
        Me.xptDisplayOtherIncomeDetail.Text = "table1"
        '
        'cmlOtherIncomeOrder
        '
        Me.cmlOtherIncomeOrder.Columns.AddRange(New XPTable.Models.Column() {Me.txtColNo, Me.txtColOtherIncome, Me.txtColOhterIncomeAmount, Me.txtColOtherIncomePrice, Me.cmdColDelete})
        '
        'txtColNo
        '
        Me.txtColNo.Editable = False
        Me.txtColNo.Width = 25
        '
        'txtColOtherIncome
        '
        Me.txtColOtherIncome.Editable = False
        Me.txtColOtherIncome.Text = "รายการ"
        Me.txtColOtherIncome.Width = 450
        '
        'txtColOhterIncomeAmount
        '
        Me.txtColOhterIncomeAmount.Text = "จำนวน"
        Me.txtColOhterIncomeAmount.Width = 85
        '
        'txtColOtherIncomePrice
        '
        Me.txtColOtherIncomePrice.Editable = False
        Me.txtColOtherIncomePrice.Text = "จำนวนเงิน"
        Me.txtColOtherIncomePrice.Width = 175
        '
        'cmdColDelete
        '
        Me.cmdColDelete.Text = "ลบ"
        Me.cmdColDelete.Width = 90
        '
        'tmlOtherIncomeOrder
        '
        Me.tmlOtherIncomeOrder.RowHeight = 34
        '
        'txtOtherIncomeTotalPrice
        '
        Me.txtOtherIncomeTotalPrice.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtOtherIncomeTotalPrice.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtOtherIncomeTotalPrice.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtOtherIncomeTotalPrice.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtOtherIncomeTotalPrice.Location = New System.Drawing.Point(574, 452)
        Me.txtOtherIncomeTotalPrice.Name = "txtOtherIncomeTotalPrice"
        Me.txtOtherIncomeTotalPrice.Size = New System.Drawing.Size(160, 24)
        Me.txtOtherIncomeTotalPrice.TabIndex = 99
        Me.txtOtherIncomeTotalPrice.Text = "150.00"
        Me.txtOtherIncomeTotalPrice.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'pnlOtherIncome
        '
        Me.pnlOtherIncome.Controls.Add(Me.cmdOtherIncome1)
        Me.pnlOtherIncome.Controls.Add(Me.cmdNextOtherIncome)
        Me.pnlOtherIncome.Controls.Add(Me.cmdOtherIncome2)
        Me.pnlOtherIncome.Controls.Add(Me.cmdPreviousOtherIncome)
        Me.pnlOtherIncome.Controls.Add(Me.cmdOtherIncome6)
        Me.pnlOtherIncome.Controls.Add(Me.cmdOtherIncome5)
        Me.pnlOtherIncome.Controls.Add(Me.cmdOtherIncome3)
        Me.pnlOtherIncome.Controls.Add(Me.cmdOtherIncome4)
        Me.pnlOtherIncome.Location = New System.Drawing.Point(6, 0)
        Me.pnlOtherIncome.Name = "pnlOtherIncome"
        Me.pnlOtherIncome.Size = New System.Drawing.Size(871, 152)
        Me.pnlOtherIncome.TabIndex = 0
        '
        'cmdOtherIncome1
        '
        Me.cmdOtherIncome1.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdOtherIncome1.BackColor = System.Drawing.Color.Transparent
        Me.cmdOtherIncome1.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdOtherIncome1.BtnStyle = MyXPButton.emunType.XPStyle.Standard
        Me.cmdOtherIncome1.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdOtherIncome1.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdOtherIncome1.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdOtherIncome1.Location = New System.Drawing.Point(5, 3)
        Me.cmdOtherIncome1.Name = "cmdOtherIncome1"
        Me.cmdOtherIncome1.Size = New System.Drawing.Size(216, 71)
        Me.cmdOtherIncome1.TabIndex = 0
        Me.cmdOtherIncome1.UseVisualStyleBackColor = False
        '
        'cmdNextOtherIncome
        '
        Me.cmdNextOtherIncome.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdNextOtherIncome.BackColor = System.Drawing.Color.Transparent
        Me.cmdNextOtherIncome.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdNextOtherIncome.BtnStyle = MyXPButton.emunType.XPStyle.Standard
        Me.cmdNextOtherIncome.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdNextOtherIncome.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cmdNextOtherIncome.Font = New System.Drawing.Font("Wingdings 3", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.cmdNextOtherIncome.ForeColor = System.Drawing.Color.Olive
        Me.cmdNextOtherIncome.Location = New System.Drawing.Point(650, 73)
        Me.cmdNextOtherIncome.Name = "cmdNextOtherIncome"
        Me.cmdNextOtherIncome.Size = New System.Drawing.Size(216, 71)
        Me.cmdNextOtherIncome.TabIndex = 7
        Me.cmdNextOtherIncome.Text = "â"
        Me.cmdNextOtherIncome.UseVisualStyleBackColor = False
        '
        'cmdOtherIncome2
        '
        Me.cmdOtherIncome2.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdOtherIncome2.BackColor = System.Drawing.Color.Transparent
        Me.cmdOtherIncome2.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdOtherIncome2.BtnStyle = MyXPButton.emunType.XPStyle.Standard
        Me.cmdOtherIncome2.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdOtherIncome2.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdOtherIncome2.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdOtherIncome2.Location = New System.Drawing.Point(220, 3)
        Me.cmdOtherIncome2.Name = "cmdOtherIncome2"
        Me.cmdOtherIncome2.Size = New System.Drawing.Size(216, 71)
        Me.cmdOtherIncome2.TabIndex = 1
        Me.cmdOtherIncome2.UseVisualStyleBackColor = False
        '
        'cmdPreviousOtherIncome
        '
        Me.cmdPreviousOtherIncome.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdPreviousOtherIncome.BackColor = System.Drawing.Color.Transparent
        Me.cmdPreviousOtherIncome.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdPreviousOtherIncome.BtnStyle = MyXPButton.emunType.XPStyle.Standard
        Me.cmdPreviousOtherIncome.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdPreviousOtherIncome.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.cmdPreviousOtherIncome.Enabled = False
        Me.cmdPreviousOtherIncome.Font = New System.Drawing.Font("Wingdings 3", 20.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.cmdPreviousOtherIncome.ForeColor = System.Drawing.Color.Olive
        Me.cmdPreviousOtherIncome.Location = New System.Drawing.Point(5, 73)
        Me.cmdPreviousOtherIncome.Name = "cmdPreviousOtherIncome"
        Me.cmdPreviousOtherIncome.Size = New System.Drawing.Size(216, 71)
        Me.cmdPreviousOtherIncome.TabIndex = 6
        Me.cmdPreviousOtherIncome.Text = "á"
        Me.cmdPreviousOtherIncome.UseVisualStyleBackColor = False
        '
        'cmdOtherIncome6
        '
        Me.cmdOtherIncome6.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdOtherIncome6.BackColor = System.Drawing.Color.Transparent
        Me.cmdOtherIncome6.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdOtherIncome6.BtnStyle = MyXPButton.emunType.XPStyle.Standard
        Me.cmdOtherIncome6.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdOtherIncome6.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdOtherIncome6.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdOtherIncome6.Location = New System.Drawing.Point(435, 73)
        Me.cmdOtherIncome6.Name = "cmdOtherIncome6"
        Me.cmdOtherIncome6.Size = New System.Drawing.Size(216, 71)
        Me.cmdOtherIncome6.TabIndex = 5
        Me.cmdOtherIncome6.UseVisualStyleBackColor = False
        '
        'cmdOtherIncome5
        '
        Me.cmdOtherIncome5.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdOtherIncome5.BackColor = System.Drawing.Color.Transparent
        Me.cmdOtherIncome5.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdOtherIncome5.BtnStyle = MyXPButton.emunType.XPStyle.Standard
        Me.cmdOtherIncome5.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdOtherIncome5.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdOtherIncome5.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdOtherIncome5.Location = New System.Drawing.Point(220, 73)
        Me.cmdOtherIncome5.Name = "cmdOtherIncome5"
        Me.cmdOtherIncome5.Size = New System.Drawing.Size(216, 71)
        Me.cmdOtherIncome5.TabIndex = 4
        Me.cmdOtherIncome5.UseVisualStyleBackColor = False
        '
        'cmdOtherIncome3
        '
        Me.cmdOtherIncome3.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdOtherIncome3.BackColor = System.Drawing.Color.Transparent
        Me.cmdOtherIncome3.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdOtherIncome3.BtnStyle = MyXPButton.emunType.XPStyle.Standard
        Me.cmdOtherIncome3.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdOtherIncome3.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdOtherIncome3.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdOtherIncome3.Location = New System.Drawing.Point(435, 3)
        Me.cmdOtherIncome3.Name = "cmdOtherIncome3"
        Me.cmdOtherIncome3.Size = New System.Drawing.Size(216, 71)
        Me.cmdOtherIncome3.TabIndex = 2
        Me.cmdOtherIncome3.UseVisualStyleBackColor = False
        '
        'cmdOtherIncome4
        '
        Me.cmdOtherIncome4.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdOtherIncome4.BackColor = System.Drawing.Color.Transparent
        Me.cmdOtherIncome4.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdOtherIncome4.BtnStyle = MyXPButton.emunType.XPStyle.Standard
        Me.cmdOtherIncome4.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdOtherIncome4.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdOtherIncome4.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cmdOtherIncome4.Location = New System.Drawing.Point(650, 3)
        Me.cmdOtherIncome4.Name = "cmdOtherIncome4"
        Me.cmdOtherIncome4.Size = New System.Drawing.Size(216, 71)
        Me.cmdOtherIncome4.TabIndex = 3
        Me.cmdOtherIncome4.UseVisualStyleBackColor = False
        '
        'lblOtherIncomeTotalPrice
        '
        Me.lblOtherIncomeTotalPrice.AutoSize = True
        Me.lblOtherIncomeTotalPrice.BackColor = System.Drawing.Color.Transparent
        Me.lblOtherIncomeTotalPrice.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblOtherIncomeTotalPrice.ForeColor = System.Drawing.Color.Navy
        Me.lblOtherIncomeTotalPrice.Location = New System.Drawing.Point(403, 456)
        Me.lblOtherIncomeTotalPrice.Name = "lblOtherIncomeTotalPrice"
        Me.lblOtherIncomeTotalPrice.Size = New System.Drawing.Size(135, 18)
        Me.lblOtherIncomeTotalPrice.TabIndex = 96
        Me.lblOtherIncomeTotalPrice.Text = "จำนวนเงินทั้งหมด :"
        Me.lblOtherIncomeTotalPrice.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblOtherIncomeHeader
        '
        Me.lblOtherIncomeHeader.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblOtherIncomeHeader.ForeColor = System.Drawing.Color.Navy
        Me.lblOtherIncomeHeader.Location = New System.Drawing.Point(22, 226)
        Me.lblOtherIncomeHeader.Name = "lblOtherIncomeHeader"
        Me.lblOtherIncomeHeader.Size = New System.Drawing.Size(392, 24)
        Me.lblOtherIncomeHeader.TabIndex = 3
        Me.lblOtherIncomeHeader.Text = "รายการที่เลือก"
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
        Me.pnlHeader.Controls.Add(Me.cmdClose)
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
        Me.pnlHeader.Size = New System.Drawing.Size(898, 67)
        Me.pnlHeader.Style = ExtendedDotNET.Controls.BorderStyle.Theme
        Me.pnlHeader.TabIndex = 4
        Me.pnlHeader.TextAntialias = True
        '
        'cmdClose
        '
        Me.cmdClose.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdClose.BackColor = System.Drawing.Color.Transparent
        Me.cmdClose.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdClose.BtnStyle = MyXPButton.emunType.XPStyle.Qat
        Me.cmdClose.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdClose.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.cmdClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdClose.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.ForeColor = System.Drawing.Color.Maroon
        Me.cmdClose.Location = New System.Drawing.Point(723, 8)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(148, 50)
        Me.cmdClose.TabIndex = 0
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'lblHeader
        '
        Me.lblHeader.AutoSize = True
        Me.lblHeader.BackColor = System.Drawing.Color.Transparent
        Me.lblHeader.Font = New System.Drawing.Font("Browallia New", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblHeader.ForeColor = System.Drawing.Color.Navy
        Me.lblHeader.Location = New System.Drawing.Point(19, 14)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(141, 38)
        Me.lblHeader.TabIndex = 3
        Me.lblHeader.Text = "Other Income"
        '
        'frmAddManualOtherIncome
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(898, 561)
        Me.Controls.Add(Me.pnlHeader)
        Me.Controls.Add(Me.grbAddOtherIncome)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAddManualOtherIncome"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Other Income"
        Me.grbAddOtherIncome.ResumeLayout(False)
        Me.grbAddOtherIncome.PerformLayout()
        Me.pnlNumberKeyPad.ResumeLayout(False)
        Me.pnlNumberKeyPad.PerformLayout()
        CType(Me.xptDisplayOtherIncomeDetail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlOtherIncome.ResumeLayout(False)
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
