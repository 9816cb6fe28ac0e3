Imports Jalmetro.UI.Controls

' One X display and one UI at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Plays the caller: ExpandoListBox is MustInherit and leaves measuring and drawing rows to the
''' derived class. It sits docked in a shown form; rows are 20 px high, 0 px when not Visible.
''' </summary>
Public Class TestList
    Inherits ExpandoListBox
    Implements IDisposable

    Public ReadOnly Form As New Form With {.StartPosition = FormStartPosition.Manual, .Location = New Point(50, 50), .Size = New Size(300, 400)}

    Public Sub New()
        ToggleRectangle = New Rectangle(2, 2, 10, 10)
        Dock = DockStyle.Fill
        Form.Controls.Add(Me)
        Form.Show()
        Application.DoEvents()
    End Sub
    ''' <summary>The values of the rows the base list box holds.</summary>
    Public Function Rows() As Object()
        Return DirectCast(Me, ListBox).Items.Cast(Of ExpandoListItem).Select(Function(row) row.Value).ToArray()
    End Function
    Protected Overrides Sub OnMeasureItem(ByVal e As MeasureItemEventArgs)
        e.ItemHeight = If(Items(e.Index).Visible, 20, 0)
    End Sub
    Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
    End Sub
    ''' <summary>Places the pointer at (x, y) of the row and hands the list box a left-button press and release.</summary>
    Public Sub ClickRow(ByVal row As Integer, ByVal x As Integer, ByVal y As Integer)
        Dim point As Point = GetItemRectangle(row).Location + New Size(x, y)
        Cursor.Position = PointToScreen(point)
        WndProc(Message.Create(Handle, &H201, New IntPtr(1), New IntPtr(point.Y << 16 Or point.X)))
        OnMouseUp(New System.Windows.Forms.MouseEventArgs(MouseButtons.Left, 1, point.X, point.Y, 0))
    End Sub
    Public Sub DoubleClickRow()
        OnMouseDoubleClick(New System.Windows.Forms.MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0))
    End Sub
    Public Shadows Sub Dispose() Implements IDisposable.Dispose
        Form.Dispose()
    End Sub
End Class
