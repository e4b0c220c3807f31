<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddEVoucherNumber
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAddEVoucherNumber))
        Me.txtEVoucherNumber = New System.Windows.Forms.TextBox
        Me.lblEVoucherHeader = New System.Windows.Forms.Label
        Me.cmdCancel = New MyXPButton.MyXPButton
        Me.txtEVoucherTotalAmount = New System.Windows.Forms.Label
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
        Me.lblEVoucherTotalAmount = New System.Windows.Forms.Label
        Me.cmdInsertEVoucher = New MyXPButton.MyXPButton
        Me.xptAddEVoucherDetail = New XPTable.Models.Table
        Me.cmlEVoucherDetail = New XPTable.Models.ColumnModel
        Me.txtColNo = New XPTable.Models.TextColumn
        Me.txtColEVoucherNumber = New XPTable.Models.TextColumn
        Me.cmdColDeleteEVoucher = New XPTable.Models.ButtonColumn
        Me.tmlEVoucherDetail = New XPTable.Models.TableModel
        Me.lblHeader = New System.Windows.Forms.Label
        Me.lblCustomerName = New System.Windows.Forms.Label
        Me.txtCustomerName = New System.Windows.Forms.TextBox
        Me.lblVoucherName = New System.Windows.Forms.Label
        Me.txtVoucherName = New System.Windows.Forms.TextBox
        Me.lblProductPrice = New System.Windows.Forms.Label
        Me.txtProductPrice = New System.Windows.Forms.TextBox
        Me.txtEVoucherTotalPrice = New System.Windows.Forms.Label
        Me.lblEVoucherTotalPrice = New System.Windows.Forms.Label
        Me.grbAddVoucherDetail = New System.Windows.Forms.GroupBox
        Me.pnlHeader = New ExtendedDotNET.Controls.Panels.Panel
        Me.pnlKeyPad.SuspendLayout()
        CType(Me.xptAddEVoucherDetail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grbAddVoucherDetail.SuspendLayout()
        Me.pnlHeader.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtEVoucherNumber
        '
        Me.txtEVoucherNumber.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtEVoucherNumber.Location = New System.Drawing.Point(21, 149)
        Me.txtEVoucherNumber.Name = "txtEVoucherNumber"
        Me.txtEVoucherNumber.Size = New System.Drawing.Size(283, 26)
        Me.txtEVoucherNumber.TabIndex = 3
        '
        'lblEVoucherHeader
        '
        Me.lblEVoucherHeader.BackColor = System.Drawing.Color.Transparent
        Me.lblEVoucherHeader.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblEVoucherHeader.ForeColor = System.Drawing.Color.Navy
        Me.lblEVoucherHeader.Location = New System.Drawing.Point(13, 123)
        Me.lblEVoucherHeader.Name = "lblEVoucherHeader"
        Me.lblEVoucherHeader.Size = New System.Drawing.Size(236, 24)
        Me.lblEVoucherHeader.TabIndex = 70
        Me.lblEVoucherHeader.Text = "กรุณาใส่หมายเลข voucher"
        '
        'cmdCancel
        '
        Me.cmdCancel.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdCancel.BackColor = System.Drawing.Color.Transparent
        Me.cmdCancel.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdCancel.BtnStyle = MyXPButton.emunType.XPStyle.OliveGreen
        Me.cmdCancel.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdCancel.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.Color.Maroon
        Me.cmdCancel.Location = New System.Drawing.Point(814, 12)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(146, 43)
        Me.cmdCancel.TabIndex = 0
        Me.cmdCancel.Text = "Close"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'txtEVoucherTotalAmount
        '
        Me.txtEVoucherTotalAmount.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtEVoucherTotalAmount.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtEVoucherTotalAmount.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtEVoucherTotalAmount.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtEVoucherTotalAmount.Location = New System.Drawing.Point(330, 364)
        Me.txtEVoucherTotalAmount.Name = "txtEVoucherTotalAmount"
        Me.txtEVoucherTotalAmount.Size = New System.Drawing.Size(141, 30)
        Me.txtEVoucherTotalAmount.TabIndex = 100
        Me.txtEVoucherTotalAmount.Text = "1,000"
        Me.txtEVoucherTotalAmount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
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
        Me.pnlKeyPad.Location = New System.Drawing.Point(22, 101)
        Me.pnlKeyPad.Name = "pnlKeyPad"
        Me.pnlKeyPad.Size = New System.Drawing.Size(199, 150)
        Me.pnlKeyPad.TabIndex = 2
        Me.pnlKeyPad.Visible = False
        '
        'cmdKeyPadSeven
        '
        Me.cmdKeyPadSeven.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdKeyPadSeven.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdKeyPadSeven.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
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
        Me.cmdKeyPadClear.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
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
        Me.cmdKeyPadSix.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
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
        Me.cmdKeyPadBack.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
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
        Me.cmdKeyPadEight.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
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
        Me.cmdKeyPadZero.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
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
        Me.cmdKeyPadOne.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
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
        Me.cmdKeyPadFive.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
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
        Me.cmdKeyPadNine.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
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
        Me.cmdKeyPadThree.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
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
        Me.cmdKeyPadTwo.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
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
        Me.cmdKeyPadFour.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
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
        'lblEVoucherTotalAmount
        '
        Me.lblEVoucherTotalAmount.BackColor = System.Drawing.Color.Transparent
        Me.lblEVoucherTotalAmount.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblEVoucherTotalAmount.ForeColor = System.Drawing.Color.Navy
        Me.lblEVoucherTotalAmount.Location = New System.Drawing.Point(139, 364)
        Me.lblEVoucherTotalAmount.Name = "lblEVoucherTotalAmount"
        Me.lblEVoucherTotalAmount.Size = New System.Drawing.Size(137, 24)
        Me.lblEVoucherTotalAmount.TabIndex = 1
        Me.lblEVoucherTotalAmount.Text = "จำนวนทั้งหมด"
        '
        'cmdInsertEVoucher
        '
        Me.cmdInsertEVoucher.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdInsertEVoucher.BackColor = System.Drawing.Color.Transparent
        Me.cmdInsertEVoucher.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdInsertEVoucher.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.cmdInsertEVoucher.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdInsertEVoucher.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.cmdInsertEVoucher.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdInsertEVoucher.ForeColor = System.Drawing.Color.Navy
        Me.cmdInsertEVoucher.Image = CType(resources.GetObject("cmdInsertEVoucher.Image"), System.Drawing.Image)
        Me.cmdInsertEVoucher.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdInsertEVoucher.Location = New System.Drawing.Point(315, 130)
        Me.cmdInsertEVoucher.Name = "cmdInsertEVoucher"
        Me.cmdInsertEVoucher.Size = New System.Drawing.Size(156, 45)
        Me.cmdInsertEVoucher.TabIndex = 4
        Me.cmdInsertEVoucher.Text = "บันทึกหมายเลข Voucher"
        Me.cmdInsertEVoucher.UseVisualStyleBackColor = False
        '
        'xptAddEVoucherDetail
        '
        Me.xptAddEVoucherDetail.AlternatingRowColor = System.Drawing.Color.PowderBlue
        Me.xptAddEVoucherDetail.ColumnModel = Me.cmlEVoucherDetail
        Me.xptAddEVoucherDetail.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xptAddEVoucherDetail.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.xptAddEVoucherDetail.FullRowSelect = True
        Me.xptAddEVoucherDetail.GridColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.xptAddEVoucherDetail.GridLines = XPTable.Models.GridLines.Both
        Me.xptAddEVoucherDetail.GridLineStyle = XPTable.Models.GridLineStyle.Dot
        Me.xptAddEVoucherDetail.HeaderFont = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xptAddEVoucherDetail.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.xptAddEVoucherDetail.Location = New System.Drawing.Point(493, 86)
        Me.xptAddEVoucherDetail.Name = "xptAddEVoucherDetail"
        Me.xptAddEVoucherDetail.NoItemsText = ""
        Me.xptAddEVoucherDetail.Size = New System.Drawing.Size(472, 415)
        Me.xptAddEVoucherDetail.TabIndex = 1
        Me.xptAddEVoucherDetail.TableModel = Me.tmlEVoucherDetail
        Me.xptAddEVoucherDetail.Text = "table1"
        '
        'cmlEVoucherDetail
        '
        Me.cmlEVoucherDetail.Columns.AddRange(New XPTable.Models.Column() {Me.txtColNo, Me.txtColEVoucherNumber, Me.cmdColDeleteEVoucher})
        '
        'txtColNo
        '
        Me.txtColNo.Width = 25
        '
        'txtColEVoucherNumber
        '
        Me.txtColEVoucherNumber.Editable = False
        Me.txtColEVoucherNumber.Text = "หมายเลข Voucher"
        Me.txtColEVoucherNumber.Width = 300
        '
        'cmdColDeleteEVoucher
        '
        Me.cmdColDeleteEVoucher.Text = ""
        Me.cmdColDeleteEVoucher.Width = 100
        '
        'tmlEVoucherDetail
        '
        Me.tmlEVoucherDetail.RowHeight = 30
        '
        'lblHeader
        '
        Me.lblHeader.BackColor = System.Drawing.Color.Transparent
        Me.lblHeader.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblHeader.ForeColor = System.Drawing.Color.Navy
        Me.lblHeader.Location = New System.Drawing.Point(17, 19)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(390, 34)
        Me.lblHeader.TabIndex = 101
        Me.lblHeader.Text = "รายละเอียดของ Voucher ที่ซื้อ"
        '
        'lblCustomerName
        '
        Me.lblCustomerName.BackColor = System.Drawing.Color.Transparent
        Me.lblCustomerName.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblCustomerName.ForeColor = System.Drawing.Color.Navy
        Me.lblCustomerName.Location = New System.Drawing.Point(14, 86)
        Me.lblCustomerName.Name = "lblCustomerName"
        Me.lblCustomerName.Size = New System.Drawing.Size(104, 24)
        Me.lblCustomerName.TabIndex = 103
        Me.lblCustomerName.Text = "ชื่อลูกค้า"
        '
        'txtCustomerName
        '
        Me.txtCustomerName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtCustomerName.Location = New System.Drawing.Point(151, 82)
        Me.txtCustomerName.Name = "txtCustomerName"
        Me.txtCustomerName.Size = New System.Drawing.Size(320, 26)
        Me.txtCustomerName.TabIndex = 2
        '
        'lblVoucherName
        '
        Me.lblVoucherName.BackColor = System.Drawing.Color.Transparent
        Me.lblVoucherName.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblVoucherName.ForeColor = System.Drawing.Color.Navy
        Me.lblVoucherName.Location = New System.Drawing.Point(13, 18)
        Me.lblVoucherName.Name = "lblVoucherName"
        Me.lblVoucherName.Size = New System.Drawing.Size(104, 24)
        Me.lblVoucherName.TabIndex = 105
        Me.lblVoucherName.Text = "ชื่อ Voucher"
        '
        'txtVoucherName
        '
        Me.txtVoucherName.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtVoucherName.Location = New System.Drawing.Point(151, 18)
        Me.txtVoucherName.Name = "txtVoucherName"
        Me.txtVoucherName.ReadOnly = True
        Me.txtVoucherName.Size = New System.Drawing.Size(320, 26)
        Me.txtVoucherName.TabIndex = 0
        '
        'lblProductPrice
        '
        Me.lblProductPrice.BackColor = System.Drawing.Color.Transparent
        Me.lblProductPrice.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblProductPrice.ForeColor = System.Drawing.Color.Navy
        Me.lblProductPrice.Location = New System.Drawing.Point(13, 50)
        Me.lblProductPrice.Name = "lblProductPrice"
        Me.lblProductPrice.Size = New System.Drawing.Size(104, 24)
        Me.lblProductPrice.TabIndex = 107
        Me.lblProductPrice.Text = "ราคา"
        '
        'txtProductPrice
        '
        Me.txtProductPrice.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtProductPrice.Location = New System.Drawing.Point(151, 50)
        Me.txtProductPrice.Name = "txtProductPrice"
        Me.txtProductPrice.ReadOnly = True
        Me.txtProductPrice.Size = New System.Drawing.Size(320, 26)
        Me.txtProductPrice.TabIndex = 1
        '
        'txtEVoucherTotalPrice
        '
        Me.txtEVoucherTotalPrice.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtEVoucherTotalPrice.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtEVoucherTotalPrice.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtEVoucherTotalPrice.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.txtEVoucherTotalPrice.Location = New System.Drawing.Point(330, 399)
        Me.txtEVoucherTotalPrice.Name = "txtEVoucherTotalPrice"
        Me.txtEVoucherTotalPrice.Size = New System.Drawing.Size(141, 30)
        Me.txtEVoucherTotalPrice.TabIndex = 109
        Me.txtEVoucherTotalPrice.Text = "0.00"
        Me.txtEVoucherTotalPrice.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblEVoucherTotalPrice
        '
        Me.lblEVoucherTotalPrice.BackColor = System.Drawing.Color.Transparent
        Me.lblEVoucherTotalPrice.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblEVoucherTotalPrice.ForeColor = System.Drawing.Color.Navy
        Me.lblEVoucherTotalPrice.Location = New System.Drawing.Point(139, 399)
        Me.lblEVoucherTotalPrice.Name = "lblEVoucherTotalPrice"
        Me.lblEVoucherTotalPrice.Size = New System.Drawing.Size(145, 24)
        Me.lblEVoucherTotalPrice.TabIndex = 108
        Me.lblEVoucherTotalPrice.Text = "ราคาทั้งหมด"
        '
        'grbAddVoucherDetail
        '
        Me.grbAddVoucherDetail.Controls.Add(Me.txtEVoucherTotalPrice)
        Me.grbAddVoucherDetail.Controls.Add(Me.lblProductPrice)
        Me.grbAddVoucherDetail.Controls.Add(Me.lblEVoucherTotalPrice)
        Me.grbAddVoucherDetail.Controls.Add(Me.txtProductPrice)
        Me.grbAddVoucherDetail.Controls.Add(Me.txtEVoucherTotalAmount)
        Me.grbAddVoucherDetail.Controls.Add(Me.lblEVoucherTotalAmount)
        Me.grbAddVoucherDetail.Controls.Add(Me.lblVoucherName)
        Me.grbAddVoucherDetail.Controls.Add(Me.txtVoucherName)
        Me.grbAddVoucherDetail.Controls.Add(Me.cmdInsertEVoucher)
        Me.grbAddVoucherDetail.Controls.Add(Me.txtEVoucherNumber)
        Me.grbAddVoucherDetail.Controls.Add(Me.lblCustomerName)
        Me.grbAddVoucherDetail.Controls.Add(Me.lblEVoucherHeader)
        Me.grbAddVoucherDetail.Controls.Add(Me.txtCustomerName)
        Me.grbAddVoucherDetail.Controls.Add(Me.pnlKeyPad)
        Me.grbAddVoucherDetail.Location = New System.Drawing.Point(5, 65)
        Me.grbAddVoucherDetail.Name = "grbAddVoucherDetail"
        Me.grbAddVoucherDetail.Size = New System.Drawing.Size(481, 436)
        Me.grbAddVoucherDetail.TabIndex = 0
        Me.grbAddVoucherDetail.TabStop = False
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
        Me.pnlHeader.Controls.Add(Me.lblHeader)
        Me.pnlHeader.Controls.Add(Me.cmdCancel)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Font = New System.Drawing.Font("Arial", 14.0!)
        Me.pnlHeader.GradientDirection = System.Drawing.Drawing2D.LinearGradientMode.Horizontal
        Me.pnlHeader.GradientEnd = System.Drawing.Color.FromArgb(CType(CType(175, Byte), Integer), CType(CType(210, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlHeader.GradientStart = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.pnlHeader.IconVisible = False
        Me.pnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.PanelIcon = Nothing
        Me.pnlHeader.Size = New System.Drawing.Size(972, 67)
        Me.pnlHeader.Style = ExtendedDotNET.Controls.BorderStyle.Flat
        Me.pnlHeader.TabIndex = 2
        Me.pnlHeader.TextAntialias = True
        '
        'frmAddEVoucherNumber
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(7, 19)
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(972, 502)
        Me.Controls.Add(Me.pnlHeader)
        Me.Controls.Add(Me.xptAddEVoucherDetail)
        Me.Controls.Add(Me.grbAddVoucherDetail)
        Me.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAddEVoucherNumber"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Purchase E Voucher Detail"
        Me.pnlKeyPad.ResumeLayout(False)
        CType(Me.xptAddEVoucherDetail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grbAddVoucherDetail.ResumeLayout(False)
        Me.grbAddVoucherDetail.PerformLayout()
        Me.pnlHeader.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents txtEVoucherNumber As System.Windows.Forms.TextBox
    Friend WithEvents lblEVoucherHeader As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As MyXPButton.MyXPButton
    Friend WithEvents cmdInsertEVoucher As MyXPButton.MyXPButton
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
    Friend WithEvents xptAddEVoucherDetail As XPTable.Models.Table
    Friend WithEvents txtEVoucherTotalAmount As System.Windows.Forms.Label
    Friend WithEvents lblEVoucherTotalAmount As System.Windows.Forms.Label
    Friend WithEvents tmlEVoucherDetail As XPTable.Models.TableModel
    Friend WithEvents cmlEVoucherDetail As XPTable.Models.ColumnModel
    Friend WithEvents txtColNo As XPTable.Models.TextColumn
    Friend WithEvents txtColEVoucherNumber As XPTable.Models.TextColumn
    Friend WithEvents cmdColDeleteEVoucher As XPTable.Models.ButtonColumn
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents lblCustomerName As System.Windows.Forms.Label
    Friend WithEvents txtCustomerName As System.Windows.Forms.TextBox
    Friend WithEvents lblVoucherName As System.Windows.Forms.Label
    Friend WithEvents txtVoucherName As System.Windows.Forms.TextBox
    Friend WithEvents lblProductPrice As System.Windows.Forms.Label
    Friend WithEvents txtProductPrice As System.Windows.Forms.TextBox
    Friend WithEvents txtEVoucherTotalPrice As System.Windows.Forms.Label
    Friend WithEvents lblEVoucherTotalPrice As System.Windows.Forms.Label
    Friend WithEvents grbAddVoucherDetail As System.Windows.Forms.GroupBox
    Friend WithEvents pnlHeader As ExtendedDotNET.Controls.Panels.Panel
End Class
