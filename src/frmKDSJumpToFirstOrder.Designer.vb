<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmKDSJumpToFirstOrder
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
    Friend WithEvents lbHeader As System.Windows.Forms.Label
    Friend WithEvents xcmdOk As MyXPButton.MyXPButton
    Friend WithEvents xcmdCancel As MyXPButton.MyXPButton
    Friend WithEvents lvwOrderDetail As System.Windows.Forms.ListView
    Friend WithEvents chdOrderNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdOrderName As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdAmount As System.Windows.Forms.ColumnHeader
    Friend WithEvents chdSubmitDateTime As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblSelectOrder As System.Windows.Forms.Label
    Friend WithEvents xcmdRefreshData As MyXPButton.MyXPButton
    Friend WithEvents chdKDSOrderNo As System.Windows.Forms.ColumnHeader
    Friend WithEvents C1StatusBar1 As C1.Win.C1Ribbon.C1StatusBar
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmKDSJumpToFirstOrder))
        Me.pnlHeader = New ExtendedDotNET.Controls.Panels.Panel
        Me.xcmdRefreshData = New MyXPButton.MyXPButton
        Me.lbHeader = New System.Windows.Forms.Label
        Me.xcmdOk = New MyXPButton.MyXPButton
        Me.xcmdCancel = New MyXPButton.MyXPButton
        Me.lvwOrderDetail = New System.Windows.Forms.ListView
        Me.chdOrderNo = New System.Windows.Forms.ColumnHeader
        Me.chdOrderName = New System.Windows.Forms.ColumnHeader
        Me.chdAmount = New System.Windows.Forms.ColumnHeader
        Me.chdSubmitDateTime = New System.Windows.Forms.ColumnHeader
        Me.chdKDSOrderNo = New System.Windows.Forms.ColumnHeader
        Me.lblSelectOrder = New System.Windows.Forms.Label
        Me.C1StatusBar1 = New C1.Win.C1Ribbon.C1StatusBar
        Me.pnlHeader.SuspendLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.pnlHeader.Controls.Add(Me.xcmdRefreshData)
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
        Me.pnlHeader.Size = New System.Drawing.Size(923, 67)
        Me.pnlHeader.Style = ExtendedDotNET.Controls.BorderStyle.FixedSingle
        Me.pnlHeader.TabIndex = 44
        Me.pnlHeader.TextAntialias = True
        '
        'xcmdRefreshData
        '
        Me.xcmdRefreshData.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdRefreshData.BackColor = System.Drawing.Color.Transparent
        Me.xcmdRefreshData.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdRefreshData.BtnStyle = MyXPButton.emunType.XPStyle.Normal
        Me.xcmdRefreshData.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdRefreshData.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xcmdRefreshData.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdRefreshData.ForeColor = System.Drawing.Color.Navy
        Me.xcmdRefreshData.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdRefreshData.Location = New System.Drawing.Point(729, 12)
        Me.xcmdRefreshData.Name = "xcmdRefreshData"
        Me.xcmdRefreshData.Size = New System.Drawing.Size(129, 45)
        Me.xcmdRefreshData.TabIndex = 114
        Me.xcmdRefreshData.Text = "Refresh"
        Me.xcmdRefreshData.UseVisualStyleBackColor = False
        '
        'lbHeader
        '
        Me.lbHeader.AutoSize = True
        Me.lbHeader.BackColor = System.Drawing.Color.Transparent
        Me.lbHeader.Font = New System.Drawing.Font("Browallia New", 21.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lbHeader.ForeColor = System.Drawing.Color.Navy
        Me.lbHeader.Location = New System.Drawing.Point(25, 18)
        Me.lbHeader.Name = "lbHeader"
        Me.lbHeader.Size = New System.Drawing.Size(351, 38)
        Me.lbHeader.TabIndex = 3
        Me.lbHeader.Text = "ย้ายรายการใน KDS ไปยังรายการแรก"
        '
        'xcmdOk
        '
        Me.xcmdOk.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdOk.BackColor = System.Drawing.Color.Transparent
        Me.xcmdOk.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdOk.BtnStyle = MyXPButton.emunType.XPStyle.Normal
        Me.xcmdOk.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdOk.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.xcmdOk.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdOk.ForeColor = System.Drawing.Color.Navy
        Me.xcmdOk.Image = CType(resources.GetObject("xcmdOk.Image"), System.Drawing.Image)
        Me.xcmdOk.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdOk.Location = New System.Drawing.Point(228, 556)
        Me.xcmdOk.Name = "xcmdOk"
        Me.xcmdOk.Size = New System.Drawing.Size(157, 54)
        Me.xcmdOk.TabIndex = 1
        Me.xcmdOk.Text = "OK"
        Me.xcmdOk.UseVisualStyleBackColor = False
        '
        'xcmdCancel
        '
        Me.xcmdCancel.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdCancel.BackColor = System.Drawing.Color.Transparent
        Me.xcmdCancel.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdCancel.BtnStyle = MyXPButton.emunType.XPStyle.Default
        Me.xcmdCancel.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdCancel.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.xcmdCancel.Font = New System.Drawing.Font("Arial", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdCancel.ForeColor = System.Drawing.Color.Maroon
        Me.xcmdCancel.Image = CType(resources.GetObject("xcmdCancel.Image"), System.Drawing.Image)
        Me.xcmdCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdCancel.Location = New System.Drawing.Point(537, 556)
        Me.xcmdCancel.Name = "xcmdCancel"
        Me.xcmdCancel.Size = New System.Drawing.Size(157, 54)
        Me.xcmdCancel.TabIndex = 2
        Me.xcmdCancel.Text = "Cancel"
        Me.xcmdCancel.UseVisualStyleBackColor = False
        '
        'lvwOrderDetail
        '
        Me.lvwOrderDetail.CheckBoxes = True
        Me.lvwOrderDetail.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.chdOrderNo, Me.chdOrderName, Me.chdAmount, Me.chdSubmitDateTime, Me.chdKDSOrderNo})
        Me.lvwOrderDetail.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lvwOrderDetail.ForeColor = System.Drawing.Color.Navy
        Me.lvwOrderDetail.GridLines = True
        Me.lvwOrderDetail.Location = New System.Drawing.Point(12, 121)
        Me.lvwOrderDetail.Name = "lvwOrderDetail"
        Me.lvwOrderDetail.Size = New System.Drawing.Size(894, 407)
        Me.lvwOrderDetail.TabIndex = 0
        Me.lvwOrderDetail.UseCompatibleStateImageBehavior = False
        Me.lvwOrderDetail.View = System.Windows.Forms.View.Details
        '
        'chdOrderNo
        '
        Me.chdOrderNo.Text = ""
        Me.chdOrderNo.Width = 45
        '
        'chdOrderName
        '
        Me.chdOrderName.Text = "รายการ"
        Me.chdOrderName.Width = 450
        '
        'chdAmount
        '
        Me.chdAmount.Text = "จำนวน"
        Me.chdAmount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.chdAmount.Width = 85
        '
        'chdSubmitDateTime
        '
        Me.chdSubmitDateTime.Text = "เวลาที่สั่ง"
        Me.chdSubmitDateTime.Width = 200
        '
        'chdKDSOrderNo
        '
        Me.chdKDSOrderNo.Text = "#"
        Me.chdKDSOrderNo.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.chdKDSOrderNo.Width = 80
        '
        'lblSelectOrder
        '
        Me.lblSelectOrder.AutoSize = True
        Me.lblSelectOrder.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblSelectOrder.ForeColor = System.Drawing.Color.Navy
        Me.lblSelectOrder.Location = New System.Drawing.Point(12, 85)
        Me.lblSelectOrder.Name = "lblSelectOrder"
        Me.lblSelectOrder.Size = New System.Drawing.Size(465, 23)
        Me.lblSelectOrder.TabIndex = 113
        Me.lblSelectOrder.Text = "เลือกรายการเพื่อเลื่อนรายการเป็นรายการแรกใน KDS"
        '
        'C1StatusBar1
        '
        Me.C1StatusBar1.Name = "C1StatusBar1"
        '
        'frmKDSJumpToFirstOrder
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 16)
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(923, 626)
        Me.Controls.Add(Me.C1StatusBar1)
        Me.Controls.Add(Me.lblSelectOrder)
        Me.Controls.Add(Me.lvwOrderDetail)
        Me.Controls.Add(Me.xcmdOk)
        Me.Controls.Add(Me.xcmdCancel)
        Me.Controls.Add(Me.pnlHeader)
        Me.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmKDSJumpToFirstOrder"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ย้ายรายการใน KDS ไปยังรายการแรก"
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        CType(Me.C1StatusBar1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
