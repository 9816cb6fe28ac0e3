''' <summary>
''' The caller's part of an ExpandoListBox: rows 20 px high (none while hidden), children
''' indented, a +/- mark in the toggle of each group, the selected row highlighted.
''' </summary>
Public Class ExampleList
    Inherits ExpandoListBox

    Public Sub New()
        ToggleRectangle = New Rectangle(4, 4, 12, 12)
    End Sub

    Protected Overrides Sub OnMeasureItem(ByVal e As MeasureItemEventArgs)
        e.ItemHeight = If(Items(e.Index).Visible, 20, 0)
    End Sub

    Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
        Dim item As ExpandoListItem = Items(e.Index)
        If Not item.Visible Then Return
        e.DrawBackground()
        Dim textLeft As Integer = If(item.Type = ExpandoListItemType.Child, 36, 20)
        If item.Type = ExpandoListItemType.Parent Then
            Dim box As Rectangle = ToggleRectangle
            box.Offset(e.Bounds.Location)
            Dim middle As New Point(box.X + box.Width \ 2, box.Y + box.Height \ 2)
            e.Graphics.DrawRectangle(Pens.Gray, box)
            e.Graphics.DrawLine(Pens.Black, box.X + 3, middle.Y, box.Right - 3, middle.Y)
            If Not item.ChildrenVisible Then e.Graphics.DrawLine(Pens.Black, middle.X, box.Y + 3, middle.X, box.Bottom - 3)
        End If
        TextRenderer.DrawText(e.Graphics, CStr(item.Value), e.Font, New Point(e.Bounds.X + textLeft, e.Bounds.Y + 2), e.ForeColor)
    End Sub

    ' Mono's ListBox keeps the height it measured for each row; switching the draw mode away and
    ' back makes it measure the rows again each time the list rebinds.
    Protected Overrides Sub OnDataSourceChanged(ByVal e As EventArgs)
        DrawMode = DrawMode.Normal
        DrawMode = DrawMode.OwnerDrawVariable
        MyBase.OnDataSourceChanged(e)
    End Sub
End Class
