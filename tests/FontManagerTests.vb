Imports Jalmetro.UI.Fonts

Public Class FontManagerTests

    <Fact>
    Public Sub SegoeUIIfiesEveryControlInTheTree()
        ' The label gets its own family, size and style so the test can tell that only the family
        ' is replaced.
        Using form As New Form(), panel As New Panel(), label As New Label()
            label.Font = New Font("DejaVu Serif", 14, FontStyle.Italic)
            panel.Controls.Add(label)
            form.Controls.Add(panel)
            FontManager.SegoeUIIfyAllControls(form)
            ' OriginalFontName holds the family that was asked for, even where the system
            ' substitutes another font and Name differs.
            Assert.Equal("Segoe UI", form.Font.OriginalFontName)
            Assert.Equal("Segoe UI", label.Font.OriginalFontName)
            ' Size and style are kept: 14 pt italic stays 14 pt italic.
            Assert.Equal(14.0F, label.Font.Size)
            Assert.Equal(FontStyle.Italic, label.Font.Style)
        End Using
    End Sub

    <Fact>
    Public Sub GetFontGivesTheAskedFamilySizeStyleAndUnit()
        ' Comparing all four properties as one array shows in a single failure which of them
        ' differs.
        Dim check = Sub(font As Font, name As String, size As Single, style As FontStyle, unit As GraphicsUnit)
                        Assert.Equal({name, size, style, unit}, {font.OriginalFontName, font.Size, font.Style, font.Unit})
                    End Sub
        Dim serif As Font = FontManager.GetFont("DejaVu Serif", 9, FontStyle.Bold, GraphicsUnit.Pixel)
        check(serif, "DejaVu Serif", 9, FontStyle.Bold, GraphicsUnit.Pixel)
        ' Name must match too, so this family has to resolve without substitution.
        Assert.Equal("DejaVu Serif", serif.Name)
        ' The shorter overloads fill in Segoe UI, the base font's family, style and unit, Regular and points.
        check(FontManager.GetFont(serif, 12), "DejaVu Serif", 12, FontStyle.Bold, GraphicsUnit.Point)
        ' Changing only the style keeps the base font's 9 px size and unit.
        check(FontManager.GetFont(serif, FontStyle.Italic), "DejaVu Serif", 9, FontStyle.Italic, GraphicsUnit.Pixel)
        check(FontManager.GetFont("DejaVu Serif", 11), "DejaVu Serif", 11, FontStyle.Regular, GraphicsUnit.Point)
        ' With no family given, Segoe UI is used.
        check(FontManager.GetFont(10, FontStyle.Bold), "Segoe UI", 10, FontStyle.Bold, GraphicsUnit.Point)
        check(FontManager.GetFont(serif.FontFamily, 8), "DejaVu Serif", 8, FontStyle.Regular, GraphicsUnit.Point)
        check(FontManager.GetFont(serif.FontFamily, 8, FontStyle.Italic), "DejaVu Serif", 8, FontStyle.Italic, GraphicsUnit.Point)
        ' Only the family is swapped, so 9 px bold stays 9 px bold.
        check(FontManager.SegoeUIIfyFont(serif), "Segoe UI", 9, FontStyle.Bold, GraphicsUnit.Pixel)
    End Sub
End Class
