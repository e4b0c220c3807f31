<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMemberPromotionPackageDiscount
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMemberPromotionPackageDiscount))
        Me.xptDisplayPackageDetail = New XPTable.Models.Table
        Me.cmlPromotionPackageDetail = New XPTable.Models.ColumnModel
        Me.txtColOrderNo = New XPTable.Models.TextColumn
        Me.txtColCouponName = New XPTable.Models.TextColumn
        Me.txtColUseDate = New XPTable.Models.TextColumn
        Me.txtColUseShop = New XPTable.Models.TextColumn
        Me.cmdColUsePromotion = New XPTable.Models.ButtonColumn
        Me.tmlPromotionPackageDetail = New XPTable.Models.TableModel
        Me.pnlHeader = New ExtendedDotNET.Controls.Panels.Panel
        Me.picHeader = New System.Windows.Forms.PictureBox
        Me.cmdCancel = New MyXPButton.MyXPButton
        Me.lblHeader = New System.Windows.Forms.Label
        Me.lblMemberName = New System.Windows.Forms.Label
        Me.txtMemberName = New System.Windows.Forms.Label
        Me.lblPromotionPackage = New System.Windows.Forms.Label
        Me.cboPromotionPackage = New System.Windows.Forms.ComboBox
        Me.lblMemberCode = New System.Windows.Forms.Label
        Me.grbPromotionPackageDetail = New System.Windows.Forms.GroupBox
        Me.lblPackageEndDate = New System.Windows.Forms.Label
        Me.txtPackageEndDate = New System.Windows.Forms.Label
        Me.lblPackageNote = New System.Windows.Forms.Label
        Me.txtPackageNote = New System.Windows.Forms.Label
        Me.lblPackageStartDate = New System.Windows.Forms.Label
        Me.txtPackageStartDate = New System.Windows.Forms.Label
        Me.txtMemberCode = New System.Windows.Forms.Label
        CType(Me.xptDisplayPackageDetail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlHeader.SuspendLayout()
        CType(Me.picHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grbPromotionPackageDetail.SuspendLayout()
        Me.SuspendLayout()
        '
        'xptDisplayPackageDetail
        '
        Me.xptDisplayPackageDetail.ColumnModel = Me.cmlPromotionPackageDetail
        Me.xptDisplayPackageDetail.EditStartAction = XPTable.Editors.EditStartAction.CustomKey
        Me.xptDisplayPackageDetail.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xptDisplayPackageDetail.ForeColor = System.Drawing.Color.FromArgb(0, 0, 192)
        Me.xptDisplayPackageDetail.GridLines = XPTable.Models.GridLines.Both
        Me.xptDisplayPackageDetail.HeaderFont = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xptDisplayPackageDetail.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.xptDisplayPackageDetail.Location = New System.Drawing.Point(10, 109)
        Me.xptDisplayPackageDetail.Name = "xptDisplayPackageDetail"
        Me.xptDisplayPackageDetail.NoItemsText = ""
        Me.xptDisplayPackageDetail.Size = New System.Drawing.Size(871, 263)
        Me.xptDisplayPackageDetail.TabIndex = 3
        Me.xptDisplayPackageDetail.TableModel = Me.tmlPromotionPackageDetail
        '
        'cmlPromotionPackageDetail
        '
        Me.cmlPromotionPackageDetail.Columns.AddRange(New XPTable.Models.Column() {Me.txtColOrderNo, Me.txtColCouponName, Me.txtColUseDate, Me.txtColUseShop, Me.cmdColUsePromotion})
        '
        'txtColOrderNo
        '
        Me.txtColOrderNo.Editable = False
        Me.txtColOrderNo.Width = 30
        '
        'txtColCouponName
        '
        Me.txtColCouponName.Editable = False
        Me.txtColCouponName.Text = "ชื่อคูปอง/ Voucher"
        Me.txtColCouponName.Width = 320
        '
        'txtColUseDate
        '
        Me.txtColUseDate.Editable = False
        Me.txtColUseDate.Text = "วันที่ใช้"
        Me.txtColUseDate.Width = 175
        '
        'txtColUseShop
        '
        Me.txtColUseShop.Editable = False
        Me.txtColUseShop.Text = "ร้านที่ใช้"
        Me.txtColUseShop.Width = 220
        '
        'cmdColUsePromotion
        '
        Me.cmdColUsePromotion.Text = ""
        Me.cmdColUsePromotion.Width = 80
        '
        'tmlPromotionPackageDetail
        '
        Me.tmlPromotionPackageDetail.RowHeight = 25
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
        Me.pnlHeader.Controls.Add(Me.picHeader)
        Me.pnlHeader.Controls.Add(Me.cmdCancel)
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
        Me.pnlHeader.Size = New System.Drawing.Size(912, 67)
        Me.pnlHeader.Style = CType(1, ExtendedDotNET.Controls.BorderStyle)
        Me.pnlHeader.TabIndex = 4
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
        Me.cmdCancel.BtnShape = CType(0, MyXPButton.emunType.BtnShape)
        Me.cmdCancel.BtnStyle = CType(2, MyXPButton.emunType.XPStyle)
        Me.cmdCancel.ButtonColorA = System.Drawing.Color.FromArgb(250, 250, 248)
        Me.cmdCancel.ButtonColorB = System.Drawing.Color.FromArgb(240, 240, 234)
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.Color.Maroon
        Me.cmdCancel.Location = New System.Drawing.Point(793, 9)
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
        Me.lblHeader.Size = New System.Drawing.Size(279, 38)
        Me.lblHeader.TabIndex = 3
        Me.lblHeader.Text = "ส่วนลดสมาชิกที่สามารถใช้ได้"
        '
        'lblMemberName
        '
        Me.lblMemberName.AutoSize = True
        Me.lblMemberName.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblMemberName.ForeColor = System.Drawing.Color.Navy
        Me.lblMemberName.Location = New System.Drawing.Point(18, 118)
        Me.lblMemberName.Name = "lblMemberName"
        Me.lblMemberName.Size = New System.Drawing.Size(111, 19)
        Me.lblMemberName.TabIndex = 101
        Me.lblMemberName.Text = "ชื่อ-นามสกุล :"
        Me.lblMemberName.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtMemberName
        '
        Me.txtMemberName.BackColor = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.txtMemberName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMemberName.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtMemberName.ForeColor = System.Drawing.Color.Black
        Me.txtMemberName.Location = New System.Drawing.Point(149, 114)
        Me.txtMemberName.Name = "txtMemberName"
        Me.txtMemberName.Size = New System.Drawing.Size(233, 27)
        Me.txtMemberName.TabIndex = 1
        Me.txtMemberName.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblPromotionPackage
        '
        Me.lblPromotionPackage.AutoSize = True
        Me.lblPromotionPackage.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblPromotionPackage.ForeColor = System.Drawing.Color.Navy
        Me.lblPromotionPackage.Location = New System.Drawing.Point(18, 159)
        Me.lblPromotionPackage.Name = "lblPromotionPackage"
        Me.lblPromotionPackage.Size = New System.Drawing.Size(105, 19)
        Me.lblPromotionPackage.TabIndex = 105
        Me.lblPromotionPackage.Text = "Promotion :"
        Me.lblPromotionPackage.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboPromotionPackage
        '
        Me.cboPromotionPackage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPromotionPackage.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.cboPromotionPackage.FormattingEnabled = True
        Me.cboPromotionPackage.Location = New System.Drawing.Point(149, 153)
        Me.cboPromotionPackage.Name = "cboPromotionPackage"
        Me.cboPromotionPackage.Size = New System.Drawing.Size(547, 31)
        Me.cboPromotionPackage.TabIndex = 2
        '
        'lblMemberCode
        '
        Me.lblMemberCode.AutoSize = True
        Me.lblMemberCode.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblMemberCode.ForeColor = System.Drawing.Color.Navy
        Me.lblMemberCode.Location = New System.Drawing.Point(16, 79)
        Me.lblMemberCode.Name = "lblMemberCode"
        Me.lblMemberCode.Size = New System.Drawing.Size(102, 19)
        Me.lblMemberCode.TabIndex = 108
        Me.lblMemberCode.Text = "รหัสสมาชิก :"
        Me.lblMemberCode.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'grbPromotionPackageDetail
        '
        Me.grbPromotionPackageDetail.Controls.Add(Me.lblPackageEndDate)
        Me.grbPromotionPackageDetail.Controls.Add(Me.txtPackageEndDate)
        Me.grbPromotionPackageDetail.Controls.Add(Me.lblPackageNote)
        Me.grbPromotionPackageDetail.Controls.Add(Me.txtPackageNote)
        Me.grbPromotionPackageDetail.Controls.Add(Me.lblPackageStartDate)
        Me.grbPromotionPackageDetail.Controls.Add(Me.txtPackageStartDate)
        Me.grbPromotionPackageDetail.Controls.Add(Me.xptDisplayPackageDetail)
        Me.grbPromotionPackageDetail.ForeColor = System.Drawing.Color.Navy
        Me.grbPromotionPackageDetail.Location = New System.Drawing.Point(12, 199)
        Me.grbPromotionPackageDetail.Name = "grbPromotionPackageDetail"
        Me.grbPromotionPackageDetail.Size = New System.Drawing.Size(894, 378)
        Me.grbPromotionPackageDetail.TabIndex = 3
        Me.grbPromotionPackageDetail.TabStop = False
        Me.grbPromotionPackageDetail.Text = "Package Detail"
        '
        'lblPackageEndDate
        '
        Me.lblPackageEndDate.AutoSize = True
        Me.lblPackageEndDate.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblPackageEndDate.ForeColor = System.Drawing.Color.Navy
        Me.lblPackageEndDate.Location = New System.Drawing.Point(20, 67)
        Me.lblPackageEndDate.Name = "lblPackageEndDate"
        Me.lblPackageEndDate.Size = New System.Drawing.Size(94, 19)
        Me.lblPackageEndDate.TabIndex = 109
        Me.lblPackageEndDate.Text = "วันที่สิ้นสุด :"
        Me.lblPackageEndDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPackageEndDate
        '
        Me.txtPackageEndDate.BackColor = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.txtPackageEndDate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPackageEndDate.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtPackageEndDate.ForeColor = System.Drawing.Color.Black
        Me.txtPackageEndDate.Location = New System.Drawing.Point(137, 63)
        Me.txtPackageEndDate.Name = "txtPackageEndDate"
        Me.txtPackageEndDate.Size = New System.Drawing.Size(233, 27)
        Me.txtPackageEndDate.TabIndex = 1
        '
        'lblPackageNote
        '
        Me.lblPackageNote.AutoSize = True
        Me.lblPackageNote.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblPackageNote.ForeColor = System.Drawing.Color.Navy
        Me.lblPackageNote.Location = New System.Drawing.Point(436, 26)
        Me.lblPackageNote.Name = "lblPackageNote"
        Me.lblPackageNote.Size = New System.Drawing.Size(89, 19)
        Me.lblPackageNote.TabIndex = 107
        Me.lblPackageNote.Text = "หมายเหตุ :"
        Me.lblPackageNote.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPackageNote
        '
        Me.txtPackageNote.BackColor = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.txtPackageNote.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPackageNote.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtPackageNote.ForeColor = System.Drawing.Color.Black
        Me.txtPackageNote.Location = New System.Drawing.Point(531, 26)
        Me.txtPackageNote.Name = "txtPackageNote"
        Me.txtPackageNote.Size = New System.Drawing.Size(350, 64)
        Me.txtPackageNote.TabIndex = 2
        '
        'lblPackageStartDate
        '
        Me.lblPackageStartDate.AutoSize = True
        Me.lblPackageStartDate.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblPackageStartDate.ForeColor = System.Drawing.Color.Navy
        Me.lblPackageStartDate.Location = New System.Drawing.Point(20, 30)
        Me.lblPackageStartDate.Name = "lblPackageStartDate"
        Me.lblPackageStartDate.Size = New System.Drawing.Size(103, 19)
        Me.lblPackageStartDate.TabIndex = 105
        Me.lblPackageStartDate.Text = "วันที่เริ่มต้น  :"
        Me.lblPackageStartDate.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtPackageStartDate
        '
        Me.txtPackageStartDate.BackColor = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.txtPackageStartDate.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPackageStartDate.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtPackageStartDate.ForeColor = System.Drawing.Color.Black
        Me.txtPackageStartDate.Location = New System.Drawing.Point(137, 26)
        Me.txtPackageStartDate.Name = "txtPackageStartDate"
        Me.txtPackageStartDate.Size = New System.Drawing.Size(233, 27)
        Me.txtPackageStartDate.TabIndex = 0
        '
        'txtMemberCode
        '
        Me.txtMemberCode.BackColor = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.txtMemberCode.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtMemberCode.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtMemberCode.ForeColor = System.Drawing.Color.Black
        Me.txtMemberCode.Location = New System.Drawing.Point(149, 75)
        Me.txtMemberCode.Name = "txtMemberCode"
        Me.txtMemberCode.Size = New System.Drawing.Size(233, 27)
        Me.txtMemberCode.TabIndex = 0
        Me.txtMemberCode.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'frmMemberPromotionPackageDiscount
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(7, 19)
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(912, 589)
        Me.Controls.Add(Me.txtMemberCode)
        Me.Controls.Add(Me.grbPromotionPackageDetail)
        Me.Controls.Add(Me.lblMemberCode)
        Me.Controls.Add(Me.cboPromotionPackage)
        Me.Controls.Add(Me.lblPromotionPackage)
        Me.Controls.Add(Me.lblMemberName)
        Me.Controls.Add(Me.txtMemberName)
        Me.Controls.Add(Me.pnlHeader)
        Me.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMemberPromotionPackageDiscount"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ส่วนลดจาก Package Promotion "
        CType(Me.xptDisplayPackageDetail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        CType(Me.picHeader, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grbPromotionPackageDetail.ResumeLayout(False)
        Me.grbPromotionPackageDetail.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents xptDisplayPackageDetail As XPTable.Models.Table
    Friend WithEvents cmlPromotionPackageDetail As XPTable.Models.ColumnModel
    Friend WithEvents txtColOrderNo As XPTable.Models.TextColumn
    Friend WithEvents txtColUseDate As XPTable.Models.TextColumn
    Friend WithEvents txtColUseShop As XPTable.Models.TextColumn
    Friend WithEvents txtColCouponName As XPTable.Models.TextColumn
    Friend WithEvents pnlHeader As ExtendedDotNET.Controls.Panels.Panel
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents cmdColUsePromotion As XPTable.Models.ButtonColumn
    Friend WithEvents cmdCancel As MyXPButton.MyXPButton
    Friend WithEvents picHeader As System.Windows.Forms.PictureBox
    Friend WithEvents tmlPromotionPackageDetail As XPTable.Models.TableModel
    Friend WithEvents lblMemberName As System.Windows.Forms.Label
    Friend WithEvents txtMemberName As System.Windows.Forms.Label
    Friend WithEvents lblPromotionPackage As System.Windows.Forms.Label
    Friend WithEvents cboPromotionPackage As System.Windows.Forms.ComboBox
    Friend WithEvents lblMemberCode As System.Windows.Forms.Label
    Friend WithEvents grbPromotionPackageDetail As System.Windows.Forms.GroupBox
    Friend WithEvents lblPackageEndDate As System.Windows.Forms.Label
    Friend WithEvents txtPackageEndDate As System.Windows.Forms.Label
    Friend WithEvents lblPackageNote As System.Windows.Forms.Label
    Friend WithEvents txtPackageNote As System.Windows.Forms.Label
    Friend WithEvents lblPackageStartDate As System.Windows.Forms.Label
    Friend WithEvents txtPackageStartDate As System.Windows.Forms.Label
    Friend WithEvents txtMemberCode As System.Windows.Forms.Label
End Class
