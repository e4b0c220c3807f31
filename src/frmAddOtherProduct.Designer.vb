<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAddOtherProduct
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

    Friend WithEvents chkOtherProductHasServiceCharge As System.Windows.Forms.CheckBox
    Friend WithEvents chkOtherProductAllowDiscount As System.Windows.Forms.CheckBox
    Friend WithEvents lblVATType As System.Windows.Forms.Label
    Friend WithEvents optOtherFoodPrintGroup As System.Windows.Forms.RadioButton
    Friend WithEvents optOtherFoodPrintSeparate As System.Windows.Forms.RadioButton
    Friend WithEvents lblOtherProductAmount As System.Windows.Forms.Label
    Friend WithEvents lblOtherProductPrice As System.Windows.Forms.Label
    Friend WithEvents lblOtherProductComment As System.Windows.Forms.Label
    Friend WithEvents lblOtherProductPrinter As System.Windows.Forms.Label
    Friend WithEvents cboOtherProductPrinter As System.Windows.Forms.ComboBox
    Friend WithEvents txtOtherProductComment As System.Windows.Forms.TextBox
    Friend WithEvents txtOtherProductAmount As System.Windows.Forms.TextBox
    Friend WithEvents txtOtherProductPrice As System.Windows.Forms.TextBox
    Friend WithEvents txtOtherProductName As System.Windows.Forms.TextBox
    Friend WithEvents lblOtherProductName As System.Windows.Forms.Label
    Friend WithEvents lblOtherProductHeader As System.Windows.Forms.Label
    Friend WithEvents xcmdSubmitOtherProduct As MyXPButton.MyXPButton
    Friend WithEvents xcmdCancel As MyXPButton.MyXPButton
    Friend WithEvents cboOtherProductVATType As System.Windows.Forms.ComboBox
    Friend WithEvents grbOtherProductPrinter As System.Windows.Forms.GroupBox
    Friend WithEvents lblProductGroup As System.Windows.Forms.Label
    Friend WithEvents cboProductGroup As System.Windows.Forms.ComboBox
    Friend WithEvents xcmdOtherProductIncreaseAmount As MyXPButton.MyXPButton
    Friend WithEvents xcmdOtherProductDecreaseAmount As MyXPButton.MyXPButton
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.chkOtherProductHasServiceCharge = New System.Windows.Forms.CheckBox
        Me.chkOtherProductAllowDiscount = New System.Windows.Forms.CheckBox
        Me.lblVATType = New System.Windows.Forms.Label
        Me.cboOtherProductVATType = New System.Windows.Forms.ComboBox
        Me.optOtherFoodPrintGroup = New System.Windows.Forms.RadioButton
        Me.optOtherFoodPrintSeparate = New System.Windows.Forms.RadioButton
        Me.lblOtherProductAmount = New System.Windows.Forms.Label
        Me.lblOtherProductPrice = New System.Windows.Forms.Label
        Me.lblOtherProductComment = New System.Windows.Forms.Label
        Me.lblOtherProductPrinter = New System.Windows.Forms.Label
        Me.cboOtherProductPrinter = New System.Windows.Forms.ComboBox
        Me.txtOtherProductComment = New System.Windows.Forms.TextBox
        Me.txtOtherProductAmount = New System.Windows.Forms.TextBox
        Me.txtOtherProductPrice = New System.Windows.Forms.TextBox
        Me.txtOtherProductName = New System.Windows.Forms.TextBox
        Me.lblOtherProductName = New System.Windows.Forms.Label
        Me.lblOtherProductHeader = New System.Windows.Forms.Label
        Me.xcmdSubmitOtherProduct = New MyXPButton.MyXPButton
        Me.xcmdCancel = New MyXPButton.MyXPButton
        Me.grbOtherProductPrinter = New System.Windows.Forms.GroupBox
        Me.lblProductGroup = New System.Windows.Forms.Label
        Me.cboProductGroup = New System.Windows.Forms.ComboBox
        Me.xcmdOtherProductIncreaseAmount = New MyXPButton.MyXPButton
        Me.xcmdOtherProductDecreaseAmount = New MyXPButton.MyXPButton
        Me.grbOtherProductPrinter.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkOtherProductHasServiceCharge
        '
        Me.chkOtherProductHasServiceCharge.Checked = True
        Me.chkOtherProductHasServiceCharge.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkOtherProductHasServiceCharge.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold)
        Me.chkOtherProductHasServiceCharge.ForeColor = System.Drawing.Color.Navy
        Me.chkOtherProductHasServiceCharge.Location = New System.Drawing.Point(122, 347)
        Me.chkOtherProductHasServiceCharge.Name = "chkOtherProductHasServiceCharge"
        Me.chkOtherProductHasServiceCharge.Size = New System.Drawing.Size(200, 24)
        Me.chkOtherProductHasServiceCharge.TabIndex = 8
        Me.chkOtherProductHasServiceCharge.Text = "คิด service charge"
        '
        'chkOtherProductAllowDiscount
        '
        Me.chkOtherProductAllowDiscount.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold)
        Me.chkOtherProductAllowDiscount.ForeColor = System.Drawing.Color.Navy
        Me.chkOtherProductAllowDiscount.Location = New System.Drawing.Point(122, 323)
        Me.chkOtherProductAllowDiscount.Name = "chkOtherProductAllowDiscount"
        Me.chkOtherProductAllowDiscount.Size = New System.Drawing.Size(200, 24)
        Me.chkOtherProductAllowDiscount.TabIndex = 7
        Me.chkOtherProductAllowDiscount.Text = "อนุญาตให้ลดราคา"
        '
        'lblVATType
        '
        Me.lblVATType.BackColor = System.Drawing.Color.Transparent
        Me.lblVATType.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold)
        Me.lblVATType.ForeColor = System.Drawing.Color.Navy
        Me.lblVATType.Location = New System.Drawing.Point(12, 187)
        Me.lblVATType.Name = "lblVATType"
        Me.lblVATType.Size = New System.Drawing.Size(104, 24)
        Me.lblVATType.TabIndex = 27
        Me.lblVATType.Text = "ชนิดของ VAT"
        '
        'cboOtherProductVATType
        '
        Me.cboOtherProductVATType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOtherProductVATType.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboOtherProductVATType.Location = New System.Drawing.Point(122, 187)
        Me.cboOtherProductVATType.Name = "cboOtherProductVATType"
        Me.cboOtherProductVATType.Size = New System.Drawing.Size(176, 26)
        Me.cboOtherProductVATType.TabIndex = 5
        '
        'optOtherFoodPrintGroup
        '
        Me.optOtherFoodPrintGroup.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold)
        Me.optOtherFoodPrintGroup.Location = New System.Drawing.Point(192, 64)
        Me.optOtherFoodPrintGroup.Name = "optOtherFoodPrintGroup"
        Me.optOtherFoodPrintGroup.Size = New System.Drawing.Size(192, 24)
        Me.optOtherFoodPrintGroup.TabIndex = 11
        Me.optOtherFoodPrintGroup.Text = "พิมพ์รวมกับรายการอื่น"
        '
        'optOtherFoodPrintSeparate
        '
        Me.optOtherFoodPrintSeparate.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold)
        Me.optOtherFoodPrintSeparate.Location = New System.Drawing.Point(26, 64)
        Me.optOtherFoodPrintSeparate.Name = "optOtherFoodPrintSeparate"
        Me.optOtherFoodPrintSeparate.Size = New System.Drawing.Size(128, 24)
        Me.optOtherFoodPrintSeparate.TabIndex = 10
        Me.optOtherFoodPrintSeparate.Text = "พิมพ์แยกเดี๋ยว"
        '
        'lblOtherProductAmount
        '
        Me.lblOtherProductAmount.BackColor = System.Drawing.Color.Transparent
        Me.lblOtherProductAmount.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold)
        Me.lblOtherProductAmount.ForeColor = System.Drawing.Color.Navy
        Me.lblOtherProductAmount.Location = New System.Drawing.Point(12, 83)
        Me.lblOtherProductAmount.Name = "lblOtherProductAmount"
        Me.lblOtherProductAmount.Size = New System.Drawing.Size(104, 32)
        Me.lblOtherProductAmount.TabIndex = 13
        Me.lblOtherProductAmount.Text = "จำนวน"
        '
        'lblOtherProductPrice
        '
        Me.lblOtherProductPrice.BackColor = System.Drawing.Color.Transparent
        Me.lblOtherProductPrice.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold)
        Me.lblOtherProductPrice.ForeColor = System.Drawing.Color.Navy
        Me.lblOtherProductPrice.Location = New System.Drawing.Point(12, 123)
        Me.lblOtherProductPrice.Name = "lblOtherProductPrice"
        Me.lblOtherProductPrice.Size = New System.Drawing.Size(104, 24)
        Me.lblOtherProductPrice.TabIndex = 12
        Me.lblOtherProductPrice.Text = "ราคา"
        '
        'lblOtherProductComment
        '
        Me.lblOtherProductComment.BackColor = System.Drawing.Color.Transparent
        Me.lblOtherProductComment.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold)
        Me.lblOtherProductComment.ForeColor = System.Drawing.Color.Navy
        Me.lblOtherProductComment.Location = New System.Drawing.Point(12, 227)
        Me.lblOtherProductComment.Name = "lblOtherProductComment"
        Me.lblOtherProductComment.Size = New System.Drawing.Size(104, 24)
        Me.lblOtherProductComment.TabIndex = 11
        Me.lblOtherProductComment.Text = "หมายเหตุ"
        '
        'lblOtherProductPrinter
        '
        Me.lblOtherProductPrinter.BackColor = System.Drawing.Color.Transparent
        Me.lblOtherProductPrinter.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold)
        Me.lblOtherProductPrinter.Location = New System.Drawing.Point(8, 32)
        Me.lblOtherProductPrinter.Name = "lblOtherProductPrinter"
        Me.lblOtherProductPrinter.Size = New System.Drawing.Size(104, 24)
        Me.lblOtherProductPrinter.TabIndex = 10
        Me.lblOtherProductPrinter.Text = "เครื่องพิมพ์"
        '
        'cboOtherProductPrinter
        '
        Me.cboOtherProductPrinter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOtherProductPrinter.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboOtherProductPrinter.Location = New System.Drawing.Point(120, 24)
        Me.cboOtherProductPrinter.Name = "cboOtherProductPrinter"
        Me.cboOtherProductPrinter.Size = New System.Drawing.Size(264, 26)
        Me.cboOtherProductPrinter.TabIndex = 9
        '
        'txtOtherProductComment
        '
        Me.txtOtherProductComment.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOtherProductComment.Location = New System.Drawing.Point(122, 227)
        Me.txtOtherProductComment.Multiline = True
        Me.txtOtherProductComment.Name = "txtOtherProductComment"
        Me.txtOtherProductComment.Size = New System.Drawing.Size(303, 88)
        Me.txtOtherProductComment.TabIndex = 6
        '
        'txtOtherProductAmount
        '
        Me.txtOtherProductAmount.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOtherProductAmount.Location = New System.Drawing.Point(122, 83)
        Me.txtOtherProductAmount.Name = "txtOtherProductAmount"
        Me.txtOtherProductAmount.Size = New System.Drawing.Size(72, 26)
        Me.txtOtherProductAmount.TabIndex = 1
        '
        'txtOtherProductPrice
        '
        Me.txtOtherProductPrice.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOtherProductPrice.Location = New System.Drawing.Point(122, 123)
        Me.txtOtherProductPrice.Name = "txtOtherProductPrice"
        Me.txtOtherProductPrice.Size = New System.Drawing.Size(176, 26)
        Me.txtOtherProductPrice.TabIndex = 4
        '
        'txtOtherProductName
        '
        Me.txtOtherProductName.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtOtherProductName.Location = New System.Drawing.Point(122, 43)
        Me.txtOtherProductName.Name = "txtOtherProductName"
        Me.txtOtherProductName.Size = New System.Drawing.Size(303, 26)
        Me.txtOtherProductName.TabIndex = 0
        '
        'lblOtherProductName
        '
        Me.lblOtherProductName.BackColor = System.Drawing.Color.Transparent
        Me.lblOtherProductName.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold)
        Me.lblOtherProductName.ForeColor = System.Drawing.Color.Navy
        Me.lblOtherProductName.Location = New System.Drawing.Point(12, 43)
        Me.lblOtherProductName.Name = "lblOtherProductName"
        Me.lblOtherProductName.Size = New System.Drawing.Size(88, 24)
        Me.lblOtherProductName.TabIndex = 2
        Me.lblOtherProductName.Text = "ชื่อ"
        '
        'lblOtherProductHeader
        '
        Me.lblOtherProductHeader.Font = New System.Drawing.Font("Browallia New", 21.75!, System.Drawing.FontStyle.Bold)
        Me.lblOtherProductHeader.ForeColor = System.Drawing.Color.Navy
        Me.lblOtherProductHeader.Location = New System.Drawing.Point(68, 8)
        Me.lblOtherProductHeader.Name = "lblOtherProductHeader"
        Me.lblOtherProductHeader.Size = New System.Drawing.Size(311, 32)
        Me.lblOtherProductHeader.TabIndex = 1
        Me.lblOtherProductHeader.Text = "เพิ่มสินค้านอกรายการ"
        Me.lblOtherProductHeader.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'xcmdSubmitOtherProduct
        '
        Me.xcmdSubmitOtherProduct.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdSubmitOtherProduct.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdSubmitOtherProduct.BtnStyle = MyXPButton.emunType.XPStyle.NoTheme
        Me.xcmdSubmitOtherProduct.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdSubmitOtherProduct.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdSubmitOtherProduct.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.xcmdSubmitOtherProduct.ForeColor = System.Drawing.Color.Navy
        Me.xcmdSubmitOtherProduct.Location = New System.Drawing.Point(61, 483)
        Me.xcmdSubmitOtherProduct.Name = "xcmdSubmitOtherProduct"
        Me.xcmdSubmitOtherProduct.Size = New System.Drawing.Size(132, 48)
        Me.xcmdSubmitOtherProduct.TabIndex = 12
        Me.xcmdSubmitOtherProduct.Text = "ตกลง"
        '
        'xcmdCancel
        '
        Me.xcmdCancel.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdCancel.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdCancel.BtnStyle = MyXPButton.emunType.XPStyle.NoTheme
        Me.xcmdCancel.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdCancel.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdCancel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold)
        Me.xcmdCancel.ForeColor = System.Drawing.Color.Navy
        Me.xcmdCancel.Location = New System.Drawing.Point(254, 483)
        Me.xcmdCancel.Name = "xcmdCancel"
        Me.xcmdCancel.Size = New System.Drawing.Size(132, 48)
        Me.xcmdCancel.TabIndex = 13
        Me.xcmdCancel.Text = "ยกเลิก"
        '
        'grbOtherProductPrinter
        '
        Me.grbOtherProductPrinter.Controls.Add(Me.lblOtherProductPrinter)
        Me.grbOtherProductPrinter.Controls.Add(Me.cboOtherProductPrinter)
        Me.grbOtherProductPrinter.Controls.Add(Me.optOtherFoodPrintGroup)
        Me.grbOtherProductPrinter.Controls.Add(Me.optOtherFoodPrintSeparate)
        Me.grbOtherProductPrinter.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold)
        Me.grbOtherProductPrinter.ForeColor = System.Drawing.Color.Navy
        Me.grbOtherProductPrinter.Location = New System.Drawing.Point(8, 374)
        Me.grbOtherProductPrinter.Name = "grbOtherProductPrinter"
        Me.grbOtherProductPrinter.Size = New System.Drawing.Size(426, 96)
        Me.grbOtherProductPrinter.TabIndex = 28
        Me.grbOtherProductPrinter.TabStop = False
        Me.grbOtherProductPrinter.Text = "เลือกเครื่องพิมพ์"
        '
        'lblProductGroup
        '
        Me.lblProductGroup.BackColor = System.Drawing.Color.Transparent
        Me.lblProductGroup.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold)
        Me.lblProductGroup.ForeColor = System.Drawing.Color.Navy
        Me.lblProductGroup.Location = New System.Drawing.Point(12, 155)
        Me.lblProductGroup.Name = "lblProductGroup"
        Me.lblProductGroup.Size = New System.Drawing.Size(104, 24)
        Me.lblProductGroup.TabIndex = 30
        Me.lblProductGroup.Text = "กลุ่มสินค้า"
        '
        'cboProductGroup
        '
        Me.cboProductGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboProductGroup.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboProductGroup.Location = New System.Drawing.Point(122, 155)
        Me.cboProductGroup.Name = "cboProductGroup"
        Me.cboProductGroup.Size = New System.Drawing.Size(303, 26)
        Me.cboProductGroup.TabIndex = 29
        '
        'xcmdOtherProductIncreaseAmount
        '
        Me.xcmdOtherProductIncreaseAmount.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdOtherProductIncreaseAmount.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdOtherProductIncreaseAmount.BtnStyle = MyXPButton.emunType.XPStyle.NoTheme
        Me.xcmdOtherProductIncreaseAmount.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdOtherProductIncreaseAmount.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdOtherProductIncreaseAmount.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdOtherProductIncreaseAmount.ForeColor = System.Drawing.Color.Navy
        Me.xcmdOtherProductIncreaseAmount.Location = New System.Drawing.Point(200, 77)
        Me.xcmdOtherProductIncreaseAmount.Name = "xcmdOtherProductIncreaseAmount"
        Me.xcmdOtherProductIncreaseAmount.Size = New System.Drawing.Size(71, 30)
        Me.xcmdOtherProductIncreaseAmount.TabIndex = 31
        Me.xcmdOtherProductIncreaseAmount.Text = "+"
        '
        'xcmdOtherProductDecreaseAmount
        '
        Me.xcmdOtherProductDecreaseAmount.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdOtherProductDecreaseAmount.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdOtherProductDecreaseAmount.BtnStyle = MyXPButton.emunType.XPStyle.NoTheme
        Me.xcmdOtherProductDecreaseAmount.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdOtherProductDecreaseAmount.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdOtherProductDecreaseAmount.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdOtherProductDecreaseAmount.ForeColor = System.Drawing.Color.Navy
        Me.xcmdOtherProductDecreaseAmount.Location = New System.Drawing.Point(293, 77)
        Me.xcmdOtherProductDecreaseAmount.Name = "xcmdOtherProductDecreaseAmount"
        Me.xcmdOtherProductDecreaseAmount.Size = New System.Drawing.Size(71, 30)
        Me.xcmdOtherProductDecreaseAmount.TabIndex = 32
        Me.xcmdOtherProductDecreaseAmount.Text = "-"
        '
        'frmAddOtherProduct
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(446, 542)
        Me.Controls.Add(Me.xcmdOtherProductDecreaseAmount)
        Me.Controls.Add(Me.xcmdOtherProductIncreaseAmount)
        Me.Controls.Add(Me.lblProductGroup)
        Me.Controls.Add(Me.cboProductGroup)
        Me.Controls.Add(Me.xcmdCancel)
        Me.Controls.Add(Me.xcmdSubmitOtherProduct)
        Me.Controls.Add(Me.grbOtherProductPrinter)
        Me.Controls.Add(Me.chkOtherProductHasServiceCharge)
        Me.Controls.Add(Me.txtOtherProductComment)
        Me.Controls.Add(Me.txtOtherProductAmount)
        Me.Controls.Add(Me.txtOtherProductPrice)
        Me.Controls.Add(Me.txtOtherProductName)
        Me.Controls.Add(Me.chkOtherProductAllowDiscount)
        Me.Controls.Add(Me.lblVATType)
        Me.Controls.Add(Me.cboOtherProductVATType)
        Me.Controls.Add(Me.lblOtherProductAmount)
        Me.Controls.Add(Me.lblOtherProductPrice)
        Me.Controls.Add(Me.lblOtherProductComment)
        Me.Controls.Add(Me.lblOtherProductName)
        Me.Controls.Add(Me.lblOtherProductHeader)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAddOtherProduct"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "เพิ่มสินค้านอกรายการ"
        Me.grbOtherProductPrinter.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
