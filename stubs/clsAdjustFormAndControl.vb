' Stand-in for the maker's clsAdjustFormAndControl library, which is not to be had here: a small working
' replacement. AdjustForm scales form sizes, control bounds and list-view columns from the standard
' screen of 1024 x 768 to the screen in use; on a standard screen it leaves every size as it is.

Namespace clsAdjustFormAndControl

    ''' <summary>Adjusts forms and controls to the screen resolution.</summary>
    Public Class AdjustForm
        ''' <summary>The screen size the forms are laid out for.</summary>
        Public Shared ReadOnly StandardScreenSize As New Size(1024, 768)

        ''' <summary>Page IDs of the multi-language texts of some forms.</summary>
        Public Enum MultiLanguageFormID
            frmCalculateFormID = 12
            frmMemberPromotionPackageDiscountFormID = 70
        End Enum

        Private Shared Function RatioX() As Double
            Return Screen.PrimaryScreen.Bounds.Width / StandardScreenSize.Width
        End Function

        Private Shared Function RatioY() As Double
            Return Screen.PrimaryScreen.Bounds.Height / StandardScreenSize.Height
        End Function

        ''' <summary>The given size scaled to the current screen.</summary>
        Public Shared Function AdjustSizeByScreenResolution(ByVal originalSize As Size) As Size
            Return New Size(CInt(originalSize.Width * RatioX()), CInt(originalSize.Height * RatioY()))
        End Function

        ''' <summary>Scales the bounds of the child controls of the given control to the current screen.</summary>
        Public Shared Sub AdjustControlByScreenResolution(ByVal parentControl As Control)
            Dim rx As Double = RatioX()
            Dim ry As Double = RatioY()
            If rx = 1 AndAlso ry = 1 Then Exit Sub
            For Each ctl As Control In parentControl.Controls
                If ctl.Dock <> DockStyle.None Then Continue For
                ctl.SetBounds(CInt(ctl.Left * rx), CInt(ctl.Top * ry), CInt(ctl.Width * rx), CInt(ctl.Height * ry))
            Next
        End Sub

        ''' <summary>Scales the column widths of a list view to the current screen.</summary>
        Public Shared Sub AdjustColumnInListviewByScreenResolution(ByVal listView As ListView)
            Dim rx As Double = RatioX()
            If rx = 1 Then Exit Sub
            For Each col As ColumnHeader In listView.Columns
                col.Width = CInt(col.Width * rx)
            Next
        End Sub
    End Class

End Namespace
