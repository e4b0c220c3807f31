''' <summary>
''' Reads numbered settings out of a promotion's property string. Values are separated by "|" if the
''' string holds any pipe, otherwise by commas. GetPromotionPropertyValue does the splitting and
''' returns the supplied default for an empty string or a position past the end. The two typed
''' getters call it with their fixed positions and a default of "0", then turn non-numeric text into
''' 0.
''' </summary>
Public Class PromotionFormat_Data

    Public Const PROPERTY_OVERPRICENOTINCLUDESERVICECHARGE As Integer = 0
    Public Enum DefaultServiceChargeForBonusProduct
        AsSetInProduct = 0
        AlwaysCalculateServiceCharge = 1
        AlwaysNotCalculateServiceCharge = 2
    End Enum
    Public Const PROPERTY_DEFAULTSERVICECHARGEFORBONUSPRODUCT As Integer = 1

    Public Shared Function GetOverPriceIncludeServiceCharge(ByVal promoProperty As String) As Integer
        Dim mProperty As String = GetPromotionPropertyValue(promoProperty, PROPERTY_OVERPRICENOTINCLUDESERVICECHARGE, "0")
        If Not IsNumeric(mProperty) Then
            Return 0
        End If
        ' CInt rounds to the nearest even integer on halves, so "1.5" gives 2 and "2.5" also gives
        ' 2.
        Return CInt(mProperty)
    End Function

    Public Shared Function GetDefaultServiceChargeForBonusProduct(ByVal promoProperty As String) As DefaultServiceChargeForBonusProduct
        Dim defaultValue As Integer
        Dim mProperty As String = GetPromotionPropertyValue(promoProperty, PROPERTY_DEFAULTSERVICECHARGEFORBONUSPRODUCT, "0")
        If Not IsNumeric(mProperty) Then
            defaultValue = 0
        Else
            defaultValue = CInt(mProperty)
        End If
        Select Case defaultValue
            Case 0
                Return DefaultServiceChargeForBonusProduct.AsSetInProduct
            Case 1
                Return DefaultServiceChargeForBonusProduct.AlwaysCalculateServiceCharge
            Case 2
                Return DefaultServiceChargeForBonusProduct.AlwaysNotCalculateServiceCharge
            ' Any other number, such as 3 or -1, falls back to the same result as 0.
            Case Else
                Return DefaultServiceChargeForBonusProduct.AsSetInProduct
        End Select
    End Function

    Public Shared Function GetPromotionPropertyValue(ByVal promoProperty As String, ByVal propertyPosition As Integer, ByVal defaultValue As String) As String
        If promoProperty = "" Then Return defaultValue
        Dim mArry() As String
        ' A pipe anywhere wins over commas: "a,b|c" splits into "a,b" and "c", so position 0
        ' returns "a,b".
        If InStr(promoProperty, "|") > 0 Then
            mArry = Split(promoProperty, "|")
        Else
            mArry = Split(promoProperty, ",")
        End If
        ' With "1|2" the array has length 2, so asking for position 2 returns the default.
        If mArry.Length <= propertyPosition Then Return defaultValue
        Return mArry(propertyPosition)
    End Function

End Class
