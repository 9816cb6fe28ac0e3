Imports Jalmetro.UI.Fonts

''' <summary>A folding list of groups, and a label that shows the row last clicked.</summary>
Public Class MainForm
    Inherits Form

    ''' <summary>
    ''' WithEvents lets the Handles clauses below attach to ItemMouseUp and ItemDoubleClick on this
    ''' list.
    ''' </summary>
    Private WithEvents List As New ExampleList With {.Dock = DockStyle.Fill}
    Private ReadOnly Clicked As New Label With {.Dock = DockStyle.Bottom, .Height = 28, .Text = "Click a row"}

    Public Sub New()
        Text = "JalmetroUI example"
        ClientSize = New Size(320, 300)
        Controls.Add(List)
        Controls.Add(Clicked)
        ' In each inner array, the first string becomes a group row and the rest are added under
        ' it with AddChild.
        For Each group As String() In {({"Fruit", "Apple", "Pear", "Plum"}), ({"Vegetables", "Leek", "Carrot"}), ({"Bread", "Rye", "Spelt"})}
            Dim parent As ExpandoListBox.ExpandoListItem = List.Items.Add(group(0))
            For Each child As String In group.Skip(1)
                parent.AddChild(child)
            Next
        Next
        ' This runs after every control is added, so the list and the label get the font change
        ' too.
        FontManager.SegoeUIIfyAllControls(Me)
    End Sub

    ''' <summary>
    ''' A click on a group's toggle only folds it and raises no ItemMouseUp, so the label keeps its
    ''' text.
    ''' </summary>
    Private Sub List_ItemMouseUp(ByVal sender As ExpandoListBox, ByVal e As ExpandoListBox.MouseEventArgs) Handles List.ItemMouseUp
        Clicked.Text = "Clicked: " & CStr(e.Item.Value)
    End Sub

    Private Sub List_ItemDoubleClick(ByVal sender As ExpandoListBox, ByVal e As ExpandoListBox.MouseEventArgs) Handles List.ItemDoubleClick
        Clicked.Text = "Double-clicked: " & CStr(e.Item.Value)
    End Sub
End Class
