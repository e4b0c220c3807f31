<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmManualSelectOrderForPromotion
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
    Friend WithEvents xptManualSelectOrder As XPTable.Models.Table
    Friend WithEvents cmlManualSelectOrder As XPTable.Models.ColumnModel
    Friend WithEvents txtColOrderNo As XPTable.Models.TextColumn
    Friend WithEvents txtColProductAmount As XPTable.Models.TextColumn
    Friend WithEvents txtColTotalPrice As XPTable.Models.TextColumn
    Friend WithEvents txtColCurrentDiscount As XPTable.Models.TextColumn
    Friend WithEvents txtColProductName As XPTable.Models.TextColumn
    Friend WithEvents txtColSalePrice As XPTable.Models.TextColumn
    Friend WithEvents txtColOrderID As XPTable.Models.TextColumn
    Friend WithEvents pnlHeader As ExtendedDotNET.Controls.Panels.Panel
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents xcmdSubmit As MyXPButton.MyXPButton
    Friend WithEvents chkColSelect As XPTable.Models.CheckBoxColumn
    Friend WithEvents cmdCancel As MyXPButton.MyXPButton
    Friend WithEvents picHeader As System.Windows.Forms.PictureBox
    Friend WithEvents tmlManualSelectOrder As XPTable.Models.TableModel
    Friend WithEvents chkSelectAll As System.Windows.Forms.CheckBox
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmManualSelectOrderForPromotion))
        Me.xptManualSelectOrder = New XPTable.Models.Table
        Me.cmlManualSelectOrder = New XPTable.Models.ColumnModel
        Me.txtColOrderNo = New XPTable.Models.TextColumn
        Me.chkColSelect = New XPTable.Models.CheckBoxColumn
        Me.txtColProductName = New XPTable.Models.TextColumn
        Me.txtColProductAmount = New XPTable.Models.TextColumn
        Me.txtColTotalPrice = New XPTable.Models.TextColumn
        Me.txtColCurrentDiscount = New XPTable.Models.TextColumn
        Me.txtColSalePrice = New XPTable.Models.TextColumn
        Me.txtColOrderID = New XPTable.Models.TextColumn
        Me.tmlManualSelectOrder = New XPTable.Models.TableModel
        Me.pnlHeader = New ExtendedDotNET.Controls.Panels.Panel
        Me.picHeader = New System.Windows.Forms.PictureBox
        Me.lblHeader = New System.Windows.Forms.Label
        Me.cmdCancel = New MyXPButton.MyXPButton
        Me.xcmdSubmit = New MyXPButton.MyXPButton
        Me.chkSelectAll = New System.Windows.Forms.CheckBox
        CType(Me.xptManualSelectOrder, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlHeader.SuspendLayout()
        CType(Me.picHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'xptManualSelectOrder
        '
        Me.xptManualSelectOrder.ColumnModel = Me.cmlManualSelectOrder
        Me.xptManualSelectOrder.EditStartAction = XPTable.Editors.EditStartAction.CustomKey
        Me.xptManualSelectOrder.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xptManualSelectOrder.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.xptManualSelectOrder.FullRowSelect = True
        Me.xptManualSelectOrder.GridLines = XPTable.Models.GridLines.Both
        Me.xptManualSelectOrder.HeaderFont = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xptManualSelectOrder.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.xptManualSelectOrder.Location = New System.Drawing.Point(11, 111)
        Me.xptManualSelectOrder.Name = "xptManualSelectOrder"
        Me.xptManualSelectOrder.NoItemsText = ""
        Me.xptManualSelectOrder.Size = New System.Drawing.Size(835, 407)
        Me.xptManualSelectOrder.TabIndex = 7
        Me.xptManualSelectOrder.TableModel = Me.tmlManualSelectOrder
        Me.xptManualSelectOrder.Text = "OtherDiscount"
        '
        'cmlManualSelectOrder
        '
        Me.cmlManualSelectOrder.Columns.AddRange(New XPTable.Models.Column() {Me.txtColOrderNo, Me.chkColSelect, Me.txtColProductName, Me.txtColProductAmount, Me.txtColTotalPrice, Me.txtColCurrentDiscount, Me.txtColSalePrice, Me.txtColOrderID})
        '
        'txtColOrderNo
        '
        Me.txtColOrderNo.Editable = False
        Me.txtColOrderNo.Width = 20
        '
        'chkColSelect
        '
        Me.chkColSelect.Alignment = XPTable.Models.ColumnAlignment.Center
        Me.chkColSelect.Text = ""
        Me.chkColSelect.Width = 35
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
        Me.txtColProductAmount.Width = 80
        '
        'txtColTotalPrice
        '
        Me.txtColTotalPrice.Alignment = XPTable.Models.ColumnAlignment.Right
        Me.txtColTotalPrice.Editable = False
        Me.txtColTotalPrice.Text = "ราคารวม"
        Me.txtColTotalPrice.Width = 100
        '
        'txtColCurrentDiscount
        '
        Me.txtColCurrentDiscount.Alignment = XPTable.Models.ColumnAlignment.Right
        Me.txtColCurrentDiscount.Editable = False
        Me.txtColCurrentDiscount.Text = "ส่วนลดต่างๆ"
        Me.txtColCurrentDiscount.Width = 100
        '
        'txtColSalePrice
        '
        Me.txtColSalePrice.Alignment = XPTable.Models.ColumnAlignment.Right
        Me.txtColSalePrice.Editable = False
        Me.txtColSalePrice.Text = "ราคาขายจริง"
        Me.txtColSalePrice.Width = 110
        '
        'txtColOrderID
        '
        Me.txtColOrderID.Text = ""
        Me.txtColOrderID.Visible = False
        '
        'tmlManualSelectOrder
        '
        Me.tmlManualSelectOrder.RowHeight = 30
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
        Me.pnlHeader.Size = New System.Drawing.Size(857, 67)
        Me.pnlHeader.Style = ExtendedDotNET.Controls.BorderStyle.System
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
        'lblHeader
        '
        Me.lblHeader.AutoSize = True
        Me.lblHeader.BackColor = System.Drawing.Color.Transparent
        Me.lblHeader.Font = New System.Drawing.Font("Browallia New", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblHeader.ForeColor = System.Drawing.Color.Navy
        Me.lblHeader.Location = New System.Drawing.Point(71, 14)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(308, 38)
        Me.lblHeader.TabIndex = 3
        Me.lblHeader.Text = "เลือกรายการที่ต้องการให้ส่วนลด"
        '
        'cmdCancel
        '
        Me.cmdCancel.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdCancel.BackColor = System.Drawing.Color.Transparent
        Me.cmdCancel.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdCancel.BtnStyle = MyXPButton.emunType.XPStyle.Style3
        Me.cmdCancel.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdCancel.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.Color.Maroon
        Me.cmdCancel.Location = New System.Drawing.Point(486, 534)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(155, 49)
        Me.cmdCancel.TabIndex = 48
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'xcmdSubmit
        '
        Me.xcmdSubmit.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdSubmit.BackColor = System.Drawing.Color.Transparent
        Me.xcmdSubmit.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdSubmit.BtnStyle = MyXPButton.emunType.XPStyle.Style1
        Me.xcmdSubmit.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdSubmit.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdSubmit.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdSubmit.ForeColor = System.Drawing.Color.Navy
        Me.xcmdSubmit.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdSubmit.Location = New System.Drawing.Point(215, 534)
        Me.xcmdSubmit.Name = "xcmdSubmit"
        Me.xcmdSubmit.Size = New System.Drawing.Size(155, 49)
        Me.xcmdSubmit.TabIndex = 51
        Me.xcmdSubmit.Text = "Ok"
        Me.xcmdSubmit.UseVisualStyleBackColor = False
        '
        'chkSelectAll
        '
        Me.chkSelectAll.AutoSize = True
        Me.chkSelectAll.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.chkSelectAll.ForeColor = System.Drawing.Color.Navy
        Me.chkSelectAll.Location = New System.Drawing.Point(53, 83)
        Me.chkSelectAll.Name = "chkSelectAll"
        Me.chkSelectAll.Size = New System.Drawing.Size(98, 22)
        Me.chkSelectAll.TabIndex = 52
        Me.chkSelectAll.Text = "Select All"
        Me.chkSelectAll.UseVisualStyleBackColor = True
        '
        'frmManualSelectOrderForPromotion
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(7, 19)
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(857, 595)
        Me.Controls.Add(Me.chkSelectAll)
        Me.Controls.Add(Me.xcmdSubmit)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.pnlHeader)
        Me.Controls.Add(Me.xptManualSelectOrder)
        Me.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmManualSelectOrderForPromotion"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "เลือกรายการที่ต้องการให้ส่วนลด"
        CType(Me.xptManualSelectOrder, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        CType(Me.picHeader, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
