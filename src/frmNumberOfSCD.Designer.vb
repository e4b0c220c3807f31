Partial Class frmNumberOfSCD
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents pnlHeader As ExtendedDotNET.Controls.Panels.Panel
    Friend WithEvents lblNoOfSCD As System.Windows.Forms.Label
    Friend WithEvents xcmdOk As MyXPButton.MyXPButton
    Friend WithEvents nudNumberSCD As System.Windows.Forms.NumericUpDown
    Friend WithEvents xcmdCancel As MyXPButton.MyXPButton
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents picHeader As System.Windows.Forms.PictureBox
    Friend WithEvents txtNumberCustomer As System.Windows.Forms.TextBox
    Friend WithEvents lblNoOfCustomer As System.Windows.Forms.Label

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmNumberOfSCD))
        Me.pnlHeader = New ExtendedDotNET.Controls.Panels.Panel()
        Me.picHeader = New System.Windows.Forms.PictureBox()
        Me.lblHeader = New System.Windows.Forms.Label()
        Me.lblNoOfSCD = New System.Windows.Forms.Label()
        Me.xcmdOk = New MyXPButton.MyXPButton()
        Me.nudNumberSCD = New System.Windows.Forms.NumericUpDown()
        Me.xcmdCancel = New MyXPButton.MyXPButton()
        Me.txtNumberCustomer = New System.Windows.Forms.TextBox()
        Me.lblNoOfCustomer = New System.Windows.Forms.Label()
        Me.pnlHeader.SuspendLayout()
        CType(Me.picHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudNumberSCD, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.pnlHeader.Size = New System.Drawing.Size(579, 67)
        Me.pnlHeader.Style = ExtendedDotNET.Controls.BorderStyle.VisualStudioNet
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
        Me.lblHeader.Font = New System.Drawing.Font("Browallia New", 20.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.lblHeader.ForeColor = System.Drawing.Color.Navy
        Me.lblHeader.Location = New System.Drawing.Point(91, 12)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(344, 36)
        Me.lblHeader.TabIndex = 3
        Me.lblHeader.Text = "Please Input Number Of Senior Citizen"
        '
        'lblNoOfSCD
        '
        Me.lblNoOfSCD.AutoSize = True
        Me.lblNoOfSCD.BackColor = System.Drawing.Color.Transparent
        Me.lblNoOfSCD.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNoOfSCD.ForeColor = System.Drawing.Color.Navy
        Me.lblNoOfSCD.Location = New System.Drawing.Point(51, 195)
        Me.lblNoOfSCD.Name = "lblNoOfSCD"
        Me.lblNoOfSCD.Size = New System.Drawing.Size(271, 25)
        Me.lblNoOfSCD.TabIndex = 98
        Me.lblNoOfSCD.Text = "Number of Senior Citizen"
        '
        'xcmdOk
        '
        Me.xcmdOk.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdOk.BackColor = System.Drawing.Color.Transparent
        Me.xcmdOk.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdOk.BtnStyle = MyXPButton.emunType.XPStyle.Standard
        Me.xcmdOk.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdOk.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdOk.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdOk.ForeColor = System.Drawing.Color.Navy
        Me.xcmdOk.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdOk.Location = New System.Drawing.Point(87, 290)
        Me.xcmdOk.Name = "xcmdOk"
        Me.xcmdOk.Size = New System.Drawing.Size(154, 47)
        Me.xcmdOk.TabIndex = 2
        Me.xcmdOk.Text = "Ok"
        Me.xcmdOk.UseVisualStyleBackColor = False
        '
        'nudNumberSCD
        '
        Me.nudNumberSCD.Font = New System.Drawing.Font("Tahoma", 26.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.nudNumberSCD.Location = New System.Drawing.Point(354, 182)
        Me.nudNumberSCD.Name = "nudNumberSCD"
        Me.nudNumberSCD.Size = New System.Drawing.Size(108, 50)
        Me.nudNumberSCD.TabIndex = 1
        Me.nudNumberSCD.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'xcmdCancel
        '
        Me.xcmdCancel.AdjustImageLocation = New System.Drawing.Point(0, 0)
        Me.xcmdCancel.BackColor = System.Drawing.Color.Transparent
        Me.xcmdCancel.BtnShape = MyXPButton.emunType.BtnShape.Rectangle
        Me.xcmdCancel.BtnStyle = MyXPButton.emunType.XPStyle.Standard
        Me.xcmdCancel.ButtonColorA = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.xcmdCancel.ButtonColorB = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.xcmdCancel.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.xcmdCancel.ForeColor = System.Drawing.Color.Navy
        Me.xcmdCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.xcmdCancel.Location = New System.Drawing.Point(337, 290)
        Me.xcmdCancel.Name = "xcmdCancel"
        Me.xcmdCancel.Size = New System.Drawing.Size(154, 47)
        Me.xcmdCancel.TabIndex = 3
        Me.xcmdCancel.Text = "Cancel"
        Me.xcmdCancel.UseVisualStyleBackColor = False
        '
        'txtNumberCustomer
        '
        Me.txtNumberCustomer.Font = New System.Drawing.Font("Tahoma", 26.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.txtNumberCustomer.Location = New System.Drawing.Point(354, 101)
        Me.txtNumberCustomer.Name = "txtNumberCustomer"
        Me.txtNumberCustomer.ReadOnly = True
        Me.txtNumberCustomer.Size = New System.Drawing.Size(108, 50)
        Me.txtNumberCustomer.TabIndex = 0
        Me.txtNumberCustomer.Text = "300"
        Me.txtNumberCustomer.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblNoOfCustomer
        '
        Me.lblNoOfCustomer.AutoSize = True
        Me.lblNoOfCustomer.BackColor = System.Drawing.Color.Transparent
        Me.lblNoOfCustomer.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNoOfCustomer.ForeColor = System.Drawing.Color.Navy
        Me.lblNoOfCustomer.Location = New System.Drawing.Point(51, 114)
        Me.lblNoOfCustomer.Name = "lblNoOfCustomer"
        Me.lblNoOfCustomer.Size = New System.Drawing.Size(229, 25)
        Me.lblNoOfCustomer.TabIndex = 104
        Me.lblNoOfCustomer.Text = "Number of Customer"
        '
        'frmNumberOfSCD
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(7, 19)
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(579, 361)
        Me.Controls.Add(Me.lblNoOfCustomer)
        Me.Controls.Add(Me.txtNumberCustomer)
        Me.Controls.Add(Me.xcmdCancel)
        Me.Controls.Add(Me.nudNumberSCD)
        Me.Controls.Add(Me.xcmdOk)
        Me.Controls.Add(Me.lblNoOfSCD)
        Me.Controls.Add(Me.pnlHeader)
        Me.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(222, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmNumberOfSCD"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "SCD Detail"
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        CType(Me.picHeader, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudNumberSCD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
