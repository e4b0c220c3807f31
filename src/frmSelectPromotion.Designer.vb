Partial Class frmSelectPromotion
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents pnlPromotion As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents cmdCancel As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblHeader = New System.Windows.Forms.Label()
        Me.pnlPromotion = New System.Windows.Forms.FlowLayoutPanel()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblHeader
        '
        Me.lblHeader.Font = New System.Drawing.Font("Arial", 14.0!)
        Me.lblHeader.Location = New System.Drawing.Point(12, 9)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(560, 30)
        Me.lblHeader.Text = "Select Promotion"
        '
        'pnlPromotion
        '
        Me.pnlPromotion.AutoScroll = True
        Me.pnlPromotion.Location = New System.Drawing.Point(12, 45)
        Me.pnlPromotion.Name = "pnlPromotion"
        Me.pnlPromotion.Size = New System.Drawing.Size(560, 260)
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(452, 315)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(120, 45)
        Me.cmdCancel.Text = "Cancel"
        '
        'frmSelectPromotion
        '
        Me.BackColor = System.Drawing.Color.Lavender
        Me.ClientSize = New System.Drawing.Size(584, 372)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblHeader)
        Me.Controls.Add(Me.pnlPromotion)
        Me.Controls.Add(Me.cmdCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmSelectPromotion"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Select Promotion"
        Me.ResumeLayout(False)

    End Sub

End Class
