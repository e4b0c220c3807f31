<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEditFlexibleProductOption
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents xcmdCancel As MyXPButton.MyXPButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents xcmdEditAmount As MyXPButton.MyXPButton
    Friend WithEvents xcmdEditDetail As MyXPButton.MyXPButton

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblHeader = New System.Windows.Forms.Label
        Me.xcmdCancel = New MyXPButton.MyXPButton
        Me.xcmdEditAmount = New MyXPButton.MyXPButton
        Me.xcmdEditDetail = New MyXPButton.MyXPButton
        Me.SuspendLayout()
        '
        'lblHeader
        '
        Me.lblHeader.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeader.ForeColor = System.Drawing.Color.Navy
        Me.lblHeader.Location = New System.Drawing.Point(14, 8)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(376, 24)
        Me.lblHeader.TabIndex = 76
        Me.lblHeader.Text = "กรุณาเลือกสิ่งที่ต้องการแก้ไขเกี่ยวกับรายการนี้"
        '
        'xcmdCancel
        '
        Me.xcmdCancel.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdCancel.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdCancel.BtnStyle = MyXPButton.emunType.XPStyle.SilverOffice2007
        Me.xcmdCancel.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdCancel.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdCancel.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold)
        Me.xcmdCancel.ForeColor = System.Drawing.Color.Navy
        Me.xcmdCancel.Location = New System.Drawing.Point(77, 189)
        Me.xcmdCancel.Name = "xcmdCancel"
        Me.xcmdCancel.Size = New System.Drawing.Size(232, 48)
        Me.xcmdCancel.TabIndex = 2
        Me.xcmdCancel.Text = "ยกเลิก"
        '
        'xcmdEditAmount
        '
        Me.xcmdEditAmount.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdEditAmount.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdEditAmount.BtnStyle = MyXPButton.emunType.XPStyle.SilverOffice2007
        Me.xcmdEditAmount.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdEditAmount.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdEditAmount.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold)
        Me.xcmdEditAmount.ForeColor = System.Drawing.Color.Navy
        Me.xcmdEditAmount.Location = New System.Drawing.Point(77, 123)
        Me.xcmdEditAmount.Name = "xcmdEditAmount"
        Me.xcmdEditAmount.Size = New System.Drawing.Size(232, 48)
        Me.xcmdEditAmount.TabIndex = 1
        Me.xcmdEditAmount.Text = "แก้ไขจำนวนสินค้า"
        '
        'xcmdEditDetail
        '
        Me.xcmdEditDetail.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdEditDetail.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdEditDetail.BtnStyle = MyXPButton.emunType.XPStyle.SilverOffice2007
        Me.xcmdEditDetail.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdEditDetail.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdEditDetail.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Bold)
        Me.xcmdEditDetail.ForeColor = System.Drawing.Color.Navy
        Me.xcmdEditDetail.Location = New System.Drawing.Point(77, 56)
        Me.xcmdEditDetail.Name = "xcmdEditDetail"
        Me.xcmdEditDetail.Size = New System.Drawing.Size(232, 48)
        Me.xcmdEditDetail.TabIndex = 0
        Me.xcmdEditDetail.Text = "แก้ไขรายละเอียด"
        '
        'frmEditFlexibleProductOption
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(405, 262)
        Me.Controls.Add(Me.lblHeader)
        Me.Controls.Add(Me.xcmdEditAmount)
        Me.Controls.Add(Me.xcmdCancel)
        Me.Controls.Add(Me.xcmdEditDetail)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEditFlexibleProductOption"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "เลือกสิ่งที่ต้องการแก้ไข"
        Me.ResumeLayout(False)

    End Sub

End Class
