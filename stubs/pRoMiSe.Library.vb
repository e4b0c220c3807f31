' Stand-in for the maker's pRoMiSe.Library, which is not to be had here: the parts that the project
' uses, a small working replacement. UtilCB holds the role modes of a computer (the PrintToKitchen
' value of its computer property: KDS (1) is the computer that sends orders to the kitchen, whose new
' lines wait at status 2 to be submitted, as the project reads PrintToKitchen = 1 elsewhere; Both is
' not told apart by any caller); FormColor holds nothing that the project uses beyond its name.

Namespace pRoMiSe.Library

    ''' <summary>Computer settings helpers.</summary>
    Public Class UtilCB
        ''' <summary>How a computer passes orders to the kitchen (the PrintToKitchen property).</summary>
        Public Enum ComputerRoleMode
            KDS = 1
            Both = 3
        End Enum
    End Class

    ''' <summary>Form colour settings (imported by the project; no member of it is used).</summary>
    Public Class FormColor
    End Class

End Namespace
