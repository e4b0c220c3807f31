Partial Class frmAddFlexibleProduct
    Inherits System.Windows.Forms.Form

    Friend WithEvents xcmdKeyboardPad As MyXPButton.MyXPButton
    Private WithEvents xcmdNextProduct As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadSeven As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadClear As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadSix As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadEight As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadZero As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadOne As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadFive As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadNine As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadThree As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadTwo As MyXPButton.MyXPButton
    Friend WithEvents cmdKeyPadFour As MyXPButton.MyXPButton
    Friend WithEvents pnlSetGroup As System.Windows.Forms.Panel
    Friend WithEvents xcmdSetGroup1 As MyXPButton.MyXPButton
    Friend WithEvents xcmdSetGroup4 As MyXPButton.MyXPButton
    Friend WithEvents xcmdSetGroup3 As MyXPButton.MyXPButton
    Friend WithEvents xcmdSetGroup2 As MyXPButton.MyXPButton
    Friend WithEvents xcmdSetGroup5 As MyXPButton.MyXPButton
    Private WithEvents xcmdComment As MyXPButton.MyXPButton
    Friend WithEvents txtAddAmount As System.Windows.Forms.TextBox
    Friend WithEvents grbAddAmount As System.Windows.Forms.GroupBox
    Friend WithEvents lblAddAmount As System.Windows.Forms.Label
    Private WithEvents xcmdProduct1 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct2 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct3 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct4 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct5 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct6 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct7 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct8 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct9 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct10 As MyXPButton.MyXPButton

    Private WithEvents xcmdProduct21 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct22 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct23 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct24 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct25 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct16 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct17 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct18 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct19 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct20 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct11 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct12 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct13 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct14 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct15 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct36 As MyXPButton.MyXPButton
End Class
