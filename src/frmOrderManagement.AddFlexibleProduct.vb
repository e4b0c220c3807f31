' Declares part of a Windows Forms form as a set of private product button fields, each held
' WithEvents so that handlers in this class declared with Handles clauses attach to whichever
' control is stored in the field. The fields start as Nothing, so the buttons must be created and
' assigned elsewhere in the class before any of those handlers can fire.
Partial Friend Class frmAddFlexibleProduct
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The declaration order does not follow the numeric suffixes, and nothing here ties a suffix
    ''' to a position on the form.
    ''' </summary>
    Private WithEvents xcmdProduct37 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct38 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct39 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct40 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct31 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct32 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct33 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct34 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct35 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct26 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct27 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct28 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct29 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct30 As MyXPButton.MyXPButton

    ''' <summary>
    ''' Because the field is WithEvents, assigning a different button to it moves the Handles-bound
    ''' handlers from the old control to the new one.
    ''' </summary>
    Private WithEvents xcmdProduct61 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct62 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct63 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct64 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct65 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct56 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct57 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct58 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct59 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct60 As MyXPButton.MyXPButton

    ''' <summary>
    ''' Private fields are reachable from every partial part of this class but not from other forms.
    ''' </summary>
    Private WithEvents xcmdProduct51 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct52 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct53 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct54 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct55 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct46 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct47 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct48 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct49 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct50 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct41 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct42 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct43 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct44 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct45 As MyXPButton.MyXPButton

    ''' <summary>
    ''' Like the others, these stay Nothing until assigned, so using one earlier throws a
    ''' NullReferenceException.
    ''' </summary>
    Private WithEvents xcmdProduct66 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct67 As MyXPButton.MyXPButton
    Private WithEvents xcmdProduct68 As MyXPButton.MyXPButton

End Class
