' Stand-in for the digital scale of the maker's FrontHardwareLib library: a device, so a plain stand-in.
' FormDigitalScale is a dialog where the weight is typed in instead of read from the scale.

Namespace FrontHardwareLib

    ''' <summary>The weight dialog: OK with a number sets fOutValue.</summary>
    Public Class FormDigitalScale
        Inherits Form

        Public ReadOnly txtWeight As New TextBox With {.Name = "txtWeight"}
        Public ReadOnly lblError As New Label With {.Name = "lblError", .ForeColor = Color.Red}
        Public WithEvents cmdOK As New Button With {.Name = "cmdOK", .Text = "OK"}
        Public ReadOnly cmdCancel As New Button With {.Name = "cmdCancel", .Text = "Cancel", .DialogResult = DialogResult.Cancel}

        ''' <summary>The weight entered, set when OK passes.</summary>
        Public fOutValue As Decimal

        Public Sub New()
            Text = "Weight"
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterScreen
            MaximizeBox = False
            MinimizeBox = False
            ClientSize = New Size(320, 150)
            Dim lbl As New Label With {.Text = "Weight"}
            lbl.SetBounds(12, 15, 90, 22)
            txtWeight.SetBounds(110, 12, 198, 24)
            lblError.SetBounds(12, 48, 296, 22)
            cmdOK.SetBounds(120, 104, 90, 34)
            cmdCancel.SetBounds(218, 104, 90, 34)
            Controls.AddRange(New Control() {lbl, txtWeight, lblError, cmdOK, cmdCancel})
            AcceptButton = cmdOK
            CancelButton = cmdCancel
        End Sub

        Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
            Dim weight As Decimal
            If Not Decimal.TryParse(txtWeight.Text.Trim(), weight) OrElse weight <= 0 Then
                lblError.Text = "Please key in a weight above 0."
                Exit Sub
            End If
            fOutValue = weight
            DialogResult = DialogResult.OK
        End Sub
    End Class

End Namespace
