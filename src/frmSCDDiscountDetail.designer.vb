<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSCDDiscountDetail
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
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSCDDiscountDetail))
        Me.xptDisplaySCDDetail = New XPTable.Models.Table
        Me.cmlSCDDetail = New XPTable.Models.ColumnModel
        Me.txtColOrderNo = New XPTable.Models.TextColumn
        Me.txtColFirstName = New XPTable.Models.TextColumn
        Me.txtColLastName = New XPTable.Models.TextColumn
        Me.txtColCitizenID = New XPTable.Models.TextColumn
        Me.cmdColEditDetail = New XPTable.Models.ButtonColumn
        Me.cmdColDeleteDetail = New XPTable.Models.ButtonColumn
        Me.tmlSCDDetail = New XPTable.Models.TableModel
        Me.pnlHeader = New ExtendedDotNET.Controls.Panels.Panel
        Me.picHeader = New System.Windows.Forms.PictureBox
        Me.cmdCancel = New MyXPButton.MyXPButton
        Me.lblHeader = New System.Windows.Forms.Label
        Me.cmdAddUpdateSCDDetail = New MyXPButton.MyXPButton
        Me.lblLastName = New System.Windows.Forms.Label
        Me.txtLastName = New System.Windows.Forms.TextBox
        Me.txtFirstName = New System.Windows.Forms.TextBox
        Me.grbSCDDetail = New System.Windows.Forms.GroupBox
        Me.txtCitizenID = New System.Windows.Forms.TextBox
        Me.lblCitizenID = New System.Windows.Forms.Label
        Me.lblFirstName = New System.Windows.Forms.Label
        Me.lblNoOfSCD = New System.Windows.Forms.Label
        Me.txtNoOfSCD = New System.Windows.Forms.TextBox
        Me.xcmdOk = New MyXPButton.MyXPButton
        CType(Me.xptDisplaySCDDetail, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlHeader.SuspendLayout()
        CType(Me.picHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grbSCDDetail.SuspendLayout()
        Me.SuspendLayout()
        '
        'xptDisplaySCDDetail
        '
        Me.xptDisplaySCDDetail.ColumnModel = Me.cmlSCDDetail
        Me.xptDisplaySCDDetail.EditStartAction = XPTable.Editors.EditStartAction.CustomKey
        Me.xptDisplaySCDDetail.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xptDisplaySCDDetail.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.xptDisplaySCDDetail.GridLines = XPTable.Models.GridLines.Both
        Me.xptDisplaySCDDetail.HeaderFont = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.xptDisplaySCDDetail.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.xptDisplaySCDDetail.Location = New System.Drawing.Point(10, 263)
        Me.xptDisplaySCDDetail.Name = "xptDisplaySCDDetail"
        Me.xptDisplaySCDDetail.NoItemsText = ""
        Me.xptDisplaySCDDetail.Size = New System.Drawing.Size(827, 243)
        Me.xptDisplaySCDDetail.TabIndex = 2
        Me.xptDisplaySCDDetail.TableModel = Me.tmlSCDDetail
        Me.xptDisplaySCDDetail.Text = "OtherDiscount"
        '
        'cmlSCDDetail
        '
        Me.cmlSCDDetail.Columns.AddRange(New XPTable.Models.Column() {Me.txtColOrderNo, Me.txtColFirstName, Me.txtColLastName, Me.txtColCitizenID, Me.cmdColEditDetail, Me.cmdColDeleteDetail})
        '
        'txtColOrderNo
        '
        Me.txtColOrderNo.Editable = False
        Me.txtColOrderNo.Width = 20
        '
        'txtColFirstName
        '
        Me.txtColFirstName.Editable = False
        Me.txtColFirstName.Text = "First Name"
        Me.txtColFirstName.Width = 220
        '
        'txtColLastName
        '
        Me.txtColLastName.Editable = False
        Me.txtColLastName.Text = "Last Name"
        Me.txtColLastName.Width = 220
        '
        'txtColCitizenID
        '
        Me.txtColCitizenID.Editable = False
        Me.txtColCitizenID.Text = "Citizen ID"
        Me.txtColCitizenID.Width = 170
        '
        'cmdColEditDetail
        '
        Me.cmdColEditDetail.Width = 80
        '
        'cmdColDeleteDetail
        '
        Me.cmdColDeleteDetail.Text = ""
        Me.cmdColDeleteDetail.Width = 80
        '
        'tmlSCDDetail
        '
        Me.tmlSCDDetail.RowHeight = 25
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
        Me.pnlHeader.Controls.Add(Me.xcmdOk)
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
        Me.pnlHeader.Size = New System.Drawing.Size(847, 67)
        Me.pnlHeader.Style = ExtendedDotNET.Controls.BorderStyle.Style2003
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
        Me.cmdCancel.BtnStyle = MyXPButton.emunType.XPStyle.CheckButton
        Me.cmdCancel.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdCancel.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCancel.ForeColor = System.Drawing.Color.Maroon
        Me.cmdCancel.Location = New System.Drawing.Point(702, 14)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(106, 43)
        Me.cmdCancel.TabIndex = 1
        Me.cmdCancel.Text = "Cancel"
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
        Me.lblHeader.Size = New System.Drawing.Size(115, 38)
        Me.lblHeader.TabIndex = 3
        Me.lblHeader.Text = "SCD Detail"
        '
        'cmdAddUpdateSCDDetail
        '
        Me.cmdAddUpdateSCDDetail.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.cmdAddUpdateSCDDetail.BackColor = System.Drawing.Color.Transparent
        Me.cmdAddUpdateSCDDetail.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.cmdAddUpdateSCDDetail.BtnStyle = MyXPButton.emunType.XPStyle.XPColor
        Me.cmdAddUpdateSCDDetail.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.cmdAddUpdateSCDDetail.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.cmdAddUpdateSCDDetail.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAddUpdateSCDDetail.ForeColor = System.Drawing.Color.Navy
        Me.cmdAddUpdateSCDDetail.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdAddUpdateSCDDetail.Location = New System.Drawing.Point(464, 80)
        Me.cmdAddUpdateSCDDetail.Name = "cmdAddUpdateSCDDetail"
        Me.cmdAddUpdateSCDDetail.Size = New System.Drawing.Size(119, 38)
        Me.cmdAddUpdateSCDDetail.TabIndex = 3
        Me.cmdAddUpdateSCDDetail.Text = "Add"
        Me.cmdAddUpdateSCDDetail.UseVisualStyleBackColor = False
        '
        'lblLastName
        '
        Me.lblLastName.AutoSize = True
        Me.lblLastName.BackColor = System.Drawing.Color.Transparent
        Me.lblLastName.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblLastName.ForeColor = System.Drawing.Color.Navy
        Me.lblLastName.Location = New System.Drawing.Point(20, 56)
        Me.lblLastName.Name = "lblLastName"
        Me.lblLastName.Size = New System.Drawing.Size(95, 19)
        Me.lblLastName.TabIndex = 95
        Me.lblLastName.Text = "Last Name"
        '
        'txtLastName
        '
        Me.txtLastName.Font = New System.Drawing.Font("Tahoma", 12.0!)
        Me.txtLastName.ForeColor = System.Drawing.Color.Black
        Me.txtLastName.Location = New System.Drawing.Point(168, 53)
        Me.txtLastName.MaxLength = 50
        Me.txtLastName.Name = "txtLastName"
        Me.txtLastName.Size = New System.Drawing.Size(276, 27)
        Me.txtLastName.TabIndex = 1
        '
        'txtFirstName
        '
        Me.txtFirstName.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtFirstName.ForeColor = System.Drawing.Color.Black
        Me.txtFirstName.Location = New System.Drawing.Point(168, 17)
        Me.txtFirstName.MaxLength = 50
        Me.txtFirstName.Name = "txtFirstName"
        Me.txtFirstName.Size = New System.Drawing.Size(276, 27)
        Me.txtFirstName.TabIndex = 0
        '
        'grbSCDDetail
        '
        Me.grbSCDDetail.Controls.Add(Me.txtCitizenID)
        Me.grbSCDDetail.Controls.Add(Me.lblCitizenID)
        Me.grbSCDDetail.Controls.Add(Me.cmdAddUpdateSCDDetail)
        Me.grbSCDDetail.Controls.Add(Me.lblFirstName)
        Me.grbSCDDetail.Controls.Add(Me.txtFirstName)
        Me.grbSCDDetail.Controls.Add(Me.txtLastName)
        Me.grbSCDDetail.Controls.Add(Me.lblLastName)
        Me.grbSCDDetail.Location = New System.Drawing.Point(15, 122)
        Me.grbSCDDetail.Name = "grbSCDDetail"
        Me.grbSCDDetail.Size = New System.Drawing.Size(600, 135)
        Me.grbSCDDetail.TabIndex = 1
        Me.grbSCDDetail.TabStop = False
        '
        'txtCitizenID
        '
        Me.txtCitizenID.Font = New System.Drawing.Font("Tahoma", 12.0!)
        Me.txtCitizenID.ForeColor = System.Drawing.Color.Black
        Me.txtCitizenID.Location = New System.Drawing.Point(168, 90)
        Me.txtCitizenID.MaxLength = 30
        Me.txtCitizenID.Name = "txtCitizenID"
        Me.txtCitizenID.Size = New System.Drawing.Size(276, 27)
        Me.txtCitizenID.TabIndex = 2
        '
        'lblCitizenID
        '
        Me.lblCitizenID.AutoSize = True
        Me.lblCitizenID.BackColor = System.Drawing.Color.Transparent
        Me.lblCitizenID.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblCitizenID.ForeColor = System.Drawing.Color.Navy
        Me.lblCitizenID.Location = New System.Drawing.Point(18, 93)
        Me.lblCitizenID.Name = "lblCitizenID"
        Me.lblCitizenID.Size = New System.Drawing.Size(90, 19)
        Me.lblCitizenID.TabIndex = 98
        Me.lblCitizenID.Text = "Citizen ID"
        '
        'lblFirstName
        '
        Me.lblFirstName.AutoSize = True
        Me.lblFirstName.BackColor = System.Drawing.Color.Transparent
        Me.lblFirstName.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblFirstName.ForeColor = System.Drawing.Color.Navy
        Me.lblFirstName.Location = New System.Drawing.Point(20, 21)
        Me.lblFirstName.Name = "lblFirstName"
        Me.lblFirstName.Size = New System.Drawing.Size(97, 19)
        Me.lblFirstName.TabIndex = 96
        Me.lblFirstName.Text = "First Name"
        '
        'lblNoOfSCD
        '
        Me.lblNoOfSCD.AutoSize = True
        Me.lblNoOfSCD.BackColor = System.Drawing.Color.Transparent
        Me.lblNoOfSCD.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblNoOfSCD.ForeColor = System.Drawing.Color.Navy
        Me.lblNoOfSCD.Location = New System.Drawing.Point(33, 90)
        Me.lblNoOfSCD.Name = "lblNoOfSCD"
        Me.lblNoOfSCD.Size = New System.Drawing.Size(213, 19)
        Me.lblNoOfSCD.TabIndex = 98
        Me.lblNoOfSCD.Text = "Number of Senoir Citizen"
        '
        'txtNoOfSCD
        '
        Me.txtNoOfSCD.Font = New System.Drawing.Font("Tahoma", 21.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNoOfSCD.ForeColor = System.Drawing.Color.Black
        Me.txtNoOfSCD.Location = New System.Drawing.Point(286, 77)
        Me.txtNoOfSCD.MaxLength = 50
        Me.txtNoOfSCD.Name = "txtNoOfSCD"
        Me.txtNoOfSCD.ReadOnly = True
        Me.txtNoOfSCD.Size = New System.Drawing.Size(90, 43)
        Me.txtNoOfSCD.TabIndex = 99
        Me.txtNoOfSCD.Text = "0"
        Me.txtNoOfSCD.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'xcmdOk
        '
        Me.xcmdOk.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdOk.BackColor = System.Drawing.Color.Transparent
        Me.xcmdOk.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdOk.BtnStyle = MyXPButton.emunType.XPStyle.XPColor
        Me.xcmdOk.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdOk.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdOk.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdOk.ForeColor = System.Drawing.Color.Navy
        Me.xcmdOk.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdOk.Location = New System.Drawing.Point(568, 14)
        Me.xcmdOk.Name = "xcmdOk"
        Me.xcmdOk.Size = New System.Drawing.Size(106, 43)
        Me.xcmdOk.TabIndex = 0
        Me.xcmdOk.Text = "Ok"
        Me.xcmdOk.UseVisualStyleBackColor = False
        '
        'frmSCDDiscountDetail
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(7, 19)
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(847, 520)
        Me.Controls.Add(Me.txtNoOfSCD)
        Me.Controls.Add(Me.lblNoOfSCD)
        Me.Controls.Add(Me.grbSCDDetail)
        Me.Controls.Add(Me.pnlHeader)
        Me.Controls.Add(Me.xptDisplaySCDDetail)
        Me.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSCDDiscountDetail"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SCD Detail"
        CType(Me.xptDisplaySCDDetail, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        CType(Me.picHeader, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grbSCDDetail.ResumeLayout(False)
        Me.grbSCDDetail.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents xptDisplaySCDDetail As XPTable.Models.Table
    Friend WithEvents cmlSCDDetail As XPTable.Models.ColumnModel
    Friend WithEvents txtColOrderNo As XPTable.Models.TextColumn
    Friend WithEvents txtColLastName As XPTable.Models.TextColumn
    Friend WithEvents txtColCitizenID As XPTable.Models.TextColumn
    Friend WithEvents txtColFirstName As XPTable.Models.TextColumn
    Friend WithEvents pnlHeader As ExtendedDotNET.Controls.Panels.Panel
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents cmdAddUpdateSCDDetail As MyXPButton.MyXPButton
    Friend WithEvents cmdColDeleteDetail As XPTable.Models.ButtonColumn
    Friend WithEvents lblLastName As System.Windows.Forms.Label
    Friend WithEvents txtLastName As System.Windows.Forms.TextBox
    Friend WithEvents lblNoOfSCD As System.Windows.Forms.Label
    Friend WithEvents txtNoOfSCD As System.Windows.Forms.TextBox
    Friend WithEvents txtFirstName As System.Windows.Forms.TextBox
    Friend WithEvents cmdColEditDetail As XPTable.Models.ButtonColumn
    Friend WithEvents grbSCDDetail As System.Windows.Forms.GroupBox
    Friend WithEvents xcmdOk As MyXPButton.MyXPButton
    Friend WithEvents lblFirstName As System.Windows.Forms.Label
    Friend WithEvents txtCitizenID As System.Windows.Forms.TextBox
    Friend WithEvents lblCitizenID As System.Windows.Forms.Label
    Friend WithEvents cmdCancel As MyXPButton.MyXPButton
    Friend WithEvents picHeader As System.Windows.Forms.PictureBox
    Friend WithEvents tmlSCDDetail As XPTable.Models.TableModel
End Class
