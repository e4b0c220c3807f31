' Stand-in for the maker's pRoMiSe.Library, which is not to be had here: the parts that the project
' uses, a small working replacement. UtilCB holds the role modes of a computer (the PrintToKitchen
' value of its computer property: 1 prints orders to kitchen printers, KDS sends them to the kitchen
' display, Both does both); FormColor holds nothing that the project uses beyond its name.

Namespace pRoMiSe.Library

    ''' <summary>Computer settings helpers.</summary>
    Public Class UtilCB
        ''' <summary>How a computer passes orders to the kitchen (the PrintToKitchen property).</summary>
        Public Enum ComputerRoleMode
            KDS = 2
            Both = 3
        End Enum
    End Class

    ''' <summary>Form colour settings (imported by the project; no member of it is used).</summary>
    Public Class FormColor
    End Class

End Namespace
