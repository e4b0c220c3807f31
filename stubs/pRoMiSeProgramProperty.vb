' Small working replacement for the maker's program-property library pRoMiSeProgramProperty (module
' ProgramPropertyFunction): looks up program-property values by id in the program property list that the front end
' loads (FrontUtil.clsUtilData.POSProgramPropertyList, columns ProgramPropertyID, PropertyValue, PropertyTextValue).

Namespace pRoMiSeProgramProperty
    Public Module ProgramPropertyFunction

        ''' <summary>Program property ids.</summary>
        Public Enum EnumProgramPropertyList
            HideEditServiceCharge = 150
            POSDiscount_SKIPCALCLUATEEXCLUDEVAT = 151
            Discount_BillPromotionBasedStaffPermission = 152
        End Enum

        ''' <summary>Front functions that control a copy or move of orders.</summary>
        Public Enum ControlFunctionID
            NoControl = 0
            ReturnOrder = 1
        End Enum

        ''' <summary>Values of the shop property DisplayReceiptVATableType.</summary>
        Public Enum EnumPOSShopProperty
            VATTypeBreakDown = 2
        End Enum

        ''' <summary>What the front program runs for (FrontUtil.clsUtilData.POSFrontProgramFor).</summary>
        Public Enum ProgramFor
            Template = 2
        End Enum

        ''' <summary>Numeric value of a program property, or the default when the list has no row for the id.</summary>
        Public Function GetProgramPropertyValue(ByVal programPropertyList As DataTable, ByVal propertyID As Integer, ByVal defaultValue As Integer) As Integer
            Dim row As DataRow = FindProperty(programPropertyList, propertyID)
            If row Is Nothing OrElse IsDBNull(row("PropertyValue")) Then Return defaultValue
            Return CInt(row("PropertyValue"))
        End Function

        ''' <summary>Text value of a program property, or the default when the list has no row for the id.</summary>
        Public Function GetProgramPropertyTextValue(ByVal programPropertyList As DataTable, ByVal propertyID As Integer, ByVal defaultValue As String) As String
            Dim row As DataRow = FindProperty(programPropertyList, propertyID)
            If row Is Nothing OrElse IsDBNull(row("PropertyTextValue")) Then Return defaultValue
            Return CStr(row("PropertyTextValue"))
        End Function

        Private Function FindProperty(ByVal programPropertyList As DataTable, ByVal propertyID As Integer) As DataRow
            If programPropertyList Is Nothing Then Return Nothing
            For Each row As DataRow In programPropertyList.Rows
                If Not IsDBNull(row("ProgramPropertyID")) AndAlso CInt(row("ProgramPropertyID")) = propertyID Then Return row
            Next
            Return Nothing
        End Function

    End Module
End Namespace
