Imports Jalmetro.UI.Controls.ExpandoListBox

Public Class ExpandoListBoxTests
    Implements IDisposable

    Private ReadOnly List As New TestList()

    Private Sub AddRows(ByVal ParamArray values() As String)
        For Each value As String In values
            List.Items.Add(value)
        Next
    End Sub

    <Fact>
    Public Sub ShowsOneRowPerValueAndSelectsByValue()
        Dim b As New Object()
        List.Items.Add("a")
        List.Items.Add(b)
        List.Items.Add("c")
        Assert.Equal({"a", b, "c"}, List.Rows())

        List.SelectedValue = b
        Assert.Equal(1, List.SelectedIndex)
        Assert.Same(List.Items(1), List.SelectedItem)
        Assert.Same(b, List.SelectedValue)
        ' Matched by reference: an equal string that is another object selects nothing.
        List.SelectedValue = New String("c"c, 1)
        Assert.Equal(1, List.SelectedIndex)
    End Sub

    <Fact>
    Public Sub ToggleClickFoldsTheGroupWithoutSelectingIt()
        Dim group As ExpandoListItem = List.Items.Add("P")
        group.AddChild("p1")
        group.AddChild("p2")
        AddRows("x")
        Assert.Equal(ExpandoListItemType.Parent, group.Type)
        Assert.Equal(ExpandoListItemType.Child, List.Items(1).Type)
        Assert.Equal({"P", "p1", "p2", "x"}, List.Rows())
        List.SelectedIndex = 2

        List.ClickRow(0, 5, 5)
        Assert.False(group.ChildrenVisible)
        Assert.False(List.Items(1).Visible Or List.Items(2).Visible)
        Assert.Equal(2, List.SelectedIndex)
        List.ClickRow(0, 5, 5)
        Assert.True(List.Items(1).Visible And List.Items(2).Visible)

        ' On the toggle of a row that is no Parent, or elsewhere on the row, a click selects.
        List.ClickRow(3, 5, 5)
        Assert.Equal(3, List.SelectedIndex)
        Assert.True(List.Items(3).ChildrenVisible)
        List.ClickRow(0, 40, 5)
        Assert.Equal(0, List.SelectedIndex)

        group.RemoveChild("p1")
        Assert.Equal({"P", "p2", "x"}, List.Rows())
        ' A child row belongs to the list, so its own children show in it too.
        List.Items(1).AddChild("p21")
        Assert.Equal({"P", "p2", "x", "p21"}, List.Rows())
    End Sub

    <Fact>
    Public Sub MouseUpAndDoubleClickReportTheRow()
        AddRows("a", "b", "c")
        Dim seen As New List(Of MouseEventArgs)
        AddHandler List.ItemMouseUp, Sub(sender, e) seen.Add(e)
        AddHandler List.ItemDoubleClick, Sub(sender, e) seen.Add(e)

        List.ClickRow(1, 40, 5)
        List.DoubleClickRow()
        Assert.Equal(2, seen.Count)
        For Each e As MouseEventArgs In seen
            Assert.Same(List.Items(1), e.Item)
            Assert.Equal(1, e.ItemIndex)
            Assert.Equal(List.GetItemRectangle(1), e.ItemRectangle)
            Assert.Equal(MouseButtons.Left, e.Button)
        Next
    End Sub

    <Fact>
    Public Sub EditsShowInTheRowsAndKeepTheSelectedRow()
        AddRows("a", "b", "c", "d", "e")
        List.SelectedValue = "c"
        List.Items.Remove("a")
        Assert.Equal("c", List.SelectedValue)
        List.Items.RemoveAt(3)
        List.Items.Remove(List.Items(2))
        List.Items.Insert(0, New ExpandoListItem("x"))
        List.Items(1) = New ExpandoListItem("y")
        Assert.Equal({"x", "y", "c"}, List.Rows())
        Assert.Same(List.Items(2), List.Items("c"))
    End Sub

    <Fact>
    Public Sub ToggleClickRaisesNoItemMouseUp()
        AddRows("a")
        List.Items.Add("P").AddChild("p1")
        Dim rows As New List(Of Integer)
        AddHandler List.ItemMouseUp, Sub(sender, e) rows.Add(e.ItemIndex)
        List.ClickRow(1, 5, 5)
        ' The same spot on a row that is no Parent is no toggle.
        List.ClickRow(0, 5, 5)
        Assert.Equal({0}, rows)
    End Sub

    <Fact>
    Public Sub ClearEmptiesTheRowsAndReportsEachItem()
        AddRows("a", "b", "c")
        List.SelectedIndex = 2
        Dim removed As New List(Of Object)
        AddHandler List.Items.ItemRemoved, Sub(sender, e) removed.Add(e.Item.Value)
        List.Items.Clear()
        Assert.Empty(List.Rows())
        Assert.Equal({"a", "b", "c"}, removed)
        Assert.Equal(-1, List.SelectedIndex)
    End Sub

    <Fact>
    Public Sub ItemsByValueFindTheRowWhereItIsNow()
        AddRows("a", "b", "c", "d", "e", "f")
        List.Items.Remove("b")
        List.Items.Remove("c")
        Assert.Equal("f", List.Items("f").Value)
        Assert.Equal(3, List.Items.IndexOf("f"))
        Assert.Equal(-1, List.Items.IndexOf("zzz"))
    End Sub

    <Fact>
    Public Sub RemovingRowsKeepsTheSelectedRow()
        AddRows("a", "b", "c", "d", "e", "f")
        List.SelectedValue = "e"
        List.Items.Remove("a")
        List.Items.Remove("d")
        Assert.Equal("e", List.SelectedValue)
        ' When the selected row goes, the next row takes its place, or the one above when it was the last.
        List.Items.Remove("e")
        Assert.Equal("f", List.SelectedValue)
        List.Items.RemoveAt(2)
        Assert.Equal("c", List.SelectedValue)

        ' A child row counts where it stands in the list: b c P p1 p2 y.
        Dim group As ExpandoListItem = List.Items.Add("P")
        group.AddChild("p1")
        group.AddChild("p2")
        AddRows("y")
        List.SelectedItem = group
        group.RemoveChild("p1")
        Assert.Same(group, List.SelectedItem)
    End Sub

    <Fact>
    Public Sub InsertedAndSetItemsTakeChildren()
        AddRows("a", "b")
        Dim x As New ExpandoListItem("x"), y As New ExpandoListItem("y"), z As New ExpandoListItem("z")
        List.Items.Insert(0, x)
        List.Items(1) = y
        List.Items("b") = z
        For Each item As ExpandoListItem In {x, y, z}
            item.AddChild(item.Value & "1")
        Next
        Assert.Equal({"x", "y", "z", "x1", "y1", "z1"}, List.Rows())
        Assert.Equal({0, 1, 2}, {x.Index, y.Index, z.Index})
    End Sub

    <Fact>
    Public Sub ListRules()
        ' Remove(value) takes the first row holding that value.
        Dim first As ExpandoListItem = List.Items.Add("v")
        Dim second As ExpandoListItem = List.Items.Add("v")
        List.Items.Remove("v")
        Assert.Equal({second}, List.Items)

        ' However often Type is set to Parent, one change away leaves no handler: the group
        ' keeps a child that is then removed from the list.
        second.AddChild("c")
        Dim child As ExpandoListItem = List.Items(1)
        second.Type = ExpandoListItemType.Parent
        second.Type = ExpandoListItemType.Parent
        second.Type = ExpandoListItemType.None
        List.Items.Remove(child)
        second.ChildrenVisible = False
        Assert.False(child.Visible)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        List.Dispose()
    End Sub
End Class
