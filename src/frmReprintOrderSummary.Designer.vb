<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReprintOrderSummary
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReprintOrderSummary))
        Me.pnlHeader = New ExtendedDotNET.Controls.Panels.Panel
        Me.picHeader = New System.Windows.Forms.PictureBox
        Me.lbHeader = New System.Windows.Forms.Label
        Me.xcmdOk = New MyXPButton.MyXPButton
        Me.xcmdCancel = New MyXPButton.MyXPButton
        Me.lblPrintedOrder = New System.Windows.Forms.Label
        Me.txtColOrderNo = New XPTable.Models.TextColumn
        Me.txtColSubmitOrderNo = New XPTable.Models.TextColumn
        Me.txtColSubmitDateTime = New XPTable.Models.TextColumn
        Me.lvwOrderDetail = New System.Windows.Forms.ListView
        Me.chdOrderName = New System.Windows.Forms.ColumnHeader
        Me.chdOrderAmount = New System.Windows.Forms.ColumnHeader
        Me.lblOrderDetail = New System.Windows.Forms.Label
        Me.xptOrderSubmitTime = New XPTable.Models.Table
        Me.cmlOrderSubmitTime = New XPTable.Models.ColumnModel
        Me.tmlOrderSubmitTime = New XPTable.Models.TableModel
        Me.pnlHeader.SuspendLayout()
        CType(Me.picHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.xptOrderSubmitTime, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.pnlHeader.Size = New System.Drawing.Size(880, 67)
        Me.pnlHeader.Style = ExtendedDotNET.Controls.BorderStyle.Rounded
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
        Me.lbHeader.Size = New System.Drawing.Size(253, 38)
        Me.lbHeader.TabIndex = 3
        Me.lbHeader.Text = "พิมพ์ใบสรุปรายการอีกครั้ง"
        '
        'xcmdOk
        '
        Me.xcmdOk.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdOk.BackColor = System.Drawing.Color.Transparent
        Me.xcmdOk.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdOk.BtnStyle = MyXPButton.emunType.XPStyle.[Default]
        Me.xcmdOk.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdOk.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xcmdOk.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdOk.ForeColor = System.Drawing.Color.Navy
        Me.xcmdOk.Image = CType(resources.GetObject("xcmdOk.Image"), System.Drawing.Image)
        Me.xcmdOk.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdOk.Location = New System.Drawing.Point(242, 495)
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
        Me.xcmdCancel.BtnStyle = MyXPButton.emunType.XPStyle.OliveGreen
        Me.xcmdCancel.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdCancel.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.xcmdCancel.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdCancel.ForeColor = System.Drawing.Color.Maroon
        Me.xcmdCancel.Image = CType(resources.GetObject("xcmdCancel.Image"), System.Drawing.Image)
        Me.xcmdCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdCancel.Location = New System.Drawing.Point(481, 495)
        Me.xcmdCancel.Name = "xcmdCancel"
        Me.xcmdCancel.Size = New System.Drawing.Size(157, 54)
        Me.xcmdCancel.TabIndex = 49
        Me.xcmdCancel.Text = "Cancel"
        Me.xcmdCancel.UseVisualStyleBackColor = False
        '
        'lblPrintedOrder
        '
        Me.lblPrintedOrder.AutoSize = True
        Me.lblPrintedOrder.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblPrintedOrder.ForeColor = System.Drawing.Color.Navy
        Me.lblPrintedOrder.Location = New System.Drawing.Point(14, 80)
        Me.lblPrintedOrder.Name = "lblPrintedOrder"
        Me.lblPrintedOrder.Size = New System.Drawing.Size(587, 23)
        Me.lblPrintedOrder.TabIndex = 107
        Me.lblPrintedOrder.Text = "กรุณาเลือกรอบการสั่งรายการสินค้าที่ต้องการพิมพ์ใบสรุปอีกครั้งหนึ่ง"
        '
        'txtColOrderNo
        '
        Me.txtColOrderNo.Editable = False
        Me.txtColOrderNo.Text = ""
        Me.txtColOrderNo.Width = 30
        '
        'txtColSubmitOrderNo
        '
        Me.txtColSubmitOrderNo.Alignment = XPTable.Models.ColumnAlignment.Center
        Me.txtColSubmitOrderNo.Editable = False
        Me.txtColSubmitOrderNo.Text = "รอบที่"
        Me.txtColSubmitOrderNo.Width = 85
        '
        'txtColSubmitDateTime
        '
        Me.txtColSubmitDateTime.Editable = False
        Me.txtColSubmitDateTime.Text = "เวลาที่สั่ง"
        Me.txtColSubmitDateTime.Width = 180
        '
        'lvwOrderDetail
        '
        Me.lvwOrderDetail.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chdOrderName, Me.chdOrderAmount})
        Me.lvwOrderDetail.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lvwOrderDetail.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lvwOrderDetail.FullRowSelect = True
        Me.lvwOrderDetail.GridLines = True
        Me.lvwOrderDetail.Location = New System.Drawing.Point(410, 156)
        Me.lvwOrderDetail.MultiSelect = False
        Me.lvwOrderDetail.Name = "lvwOrderDetail"
        Me.lvwOrderDetail.Size = New System.Drawing.Size(458, 314)
        Me.lvwOrderDetail.TabIndex = 109
        Me.lvwOrderDetail.UseCompatibleStateImageBehavior = False
        Me.lvwOrderDetail.View = System.Windows.Forms.View.Details
        '
        'chdOrderName
        '
        Me.chdOrderName.Text = "รายการ"
        Me.chdOrderName.Width = 342
        '
        'chdOrderAmount
        '
        Me.chdOrderAmount.Text = "จำนวน"
        Me.chdOrderAmount.Width = 93
        '
        'lblOrderDetail
        '
        Me.lblOrderDetail.AutoSize = True
        Me.lblOrderDetail.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblOrderDetail.ForeColor = System.Drawing.Color.Navy
        Me.lblOrderDetail.Location = New System.Drawing.Point(408, 135)
        Me.lblOrderDetail.Name = "lblOrderDetail"
        Me.lblOrderDetail.Size = New System.Drawing.Size(193, 18)
        Me.lblOrderDetail.TabIndex = 110
        Me.lblOrderDetail.Text = "รายชื่อสินค้าของรอบการสั่ง"
        '
        'xptOrderSubmitTime
        '
        Me.xptOrderSubmitTime.AlternatingRowColor = System.Drawing.Color.AliceBlue
        Me.xptOrderSubmitTime.ColumnModel = Me.cmlOrderSubmitTime
        Me.xptOrderSubmitTime.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xptOrderSubmitTime.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.xptOrderSubmitTime.FullRowSelect = True
        Me.xptOrderSubmitTime.GridColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.xptOrderSubmitTime.GridLines = XPTable.Models.GridLines.Both
        Me.xptOrderSubmitTime.GridLineStyle = XPTable.Models.GridLineStyle.Dash
        Me.xptOrderSubmitTime.HeaderFont = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xptOrderSubmitTime.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.xptOrderSubmitTime.Location = New System.Drawing.Point(18, 106)
        Me.xptOrderSubmitTime.Name = "xptOrderSubmitTime"
        Me.xptOrderSubmitTime.NoItemsText = ""
        Me.xptOrderSubmitTime.Size = New System.Drawing.Size(361, 364)
        Me.xptOrderSubmitTime.TabIndex = 111
        Me.xptOrderSubmitTime.TableModel = Me.tmlOrderSubmitTime
        Me.xptOrderSubmitTime.Text = "table1"
        '
        'cmlOrderSubmitTime
        '
        Me.cmlOrderSubmitTime.Columns.AddRange(New XPTable.Models.Column() {Me.txtColOrderNo, Me.txtColSubmitOrderNo, Me.txtColSubmitDateTime})
        Me.cmlOrderSubmitTime.HeaderHeight = 30
        '
        'tmlOrderSubmitTime
        '
        Me.tmlOrderSubmitTime.RowHeight = 36
        '
        'frmReprintOrderSummary
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(880, 565)
        Me.Controls.Add(Me.xptOrderSubmitTime)
        Me.Controls.Add(Me.lblOrderDetail)
        Me.Controls.Add(Me.lvwOrderDetail)
        Me.Controls.Add(Me.xcmdOk)
        Me.Controls.Add(Me.xcmdCancel)
        Me.Controls.Add(Me.lblPrintedOrder)
        Me.Controls.Add(Me.pnlHeader)
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmReprintOrderSummary"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "พิมพ์ใบสรุปรายการอีกครั้ง"
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        CType(Me.picHeader, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.xptOrderSubmitTime, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pnlHeader As ExtendedDotNET.Controls.Panels.Panel
    Friend WithEvents picHeader As System.Windows.Forms.PictureBox
    Friend WithEvents lbHeader As System.Windows.Forms.Label
    Friend WithEvents lblPrintedOrder As System.Windows.Forms.Label
    Friend WithEvents xcmdOk As MyXPButton.MyXPButton
    Friend WithEvents xcmdCancel As MyXPButton.MyXPButton
    Friend WithEvents txtColOrderNo As XPTable.Models.TextColumn
    Friend WithEvents txtColSubmitOrderNo As XPTable.Models.TextColumn
    Friend WithEvents txtColSubmitDateTime As XPTable.Models.TextColumn
    Friend WithEvents lvwOrderDetail As System.Windows.Forms.ListView
    Friend WithEvents chdOrderName As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdOrderAmount As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblOrderDetail As System.Windows.Forms.Label
    Friend WithEvents xptOrderSubmitTime As XPTable.Models.Table
    Friend WithEvents cmlOrderSubmitTime As XPTable.Models.ColumnModel
    Friend WithEvents tmlOrderSubmitTime As XPTable.Models.TableModel
End Class
