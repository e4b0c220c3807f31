''' <summary>
''' Shared integer codes and relative resource folder paths: three permission levels for editing
''' printed orders, two document status values, two document type values, and the discount and menu
''' button image folders.
''' </summary>
Module GlobalConstant

    Friend Const ALLOWEDITPRINTEDORDER_NOTALLOW As Integer = 0
    Friend Const ALLOWEDITPRINTEDORDER_ALLOW As Integer = 1
    Friend Const ALLOWEDITPRINTEDORDER_ALLOWWITHAUTORIZE As Integer = 2

    Friend Const POS_IMAGEDISCOUNT_FOLDER As String = "Resources\DiscountButton"
    Friend Const POS_IMAGEMENU_FOLDER As String = "Resources\MenuItem"

    Friend Const DOCUMENTSTATUS_WORKING As Integer = 1
    Friend Const DOCUMENTSTATUS_APPROVE As Integer = 2

    Public Const DOCUMENTTYPE_TRANSFER As Integer = 3
    Public Const DOCUMENTTYPE_TRANSFERNOINVENTORY As Integer = 6

End Module
