' Provides an abstract owner-drawn list box whose rows are ExpandoListItem objects held in an
' ExpandoItemList, where Parent rows can show or hide their Child rows. Every add, replace or
' remove made through that list raises an event. The control handles each one by rebinding the
' base DataSource to the list, so the base list box tracks it. Left mouse presses are checked in
' WndProc: a press inside ToggleRectangle on a Parent row flips that row's ChildrenVisible and
' rebinds, and the native list box never sees it. Mouse-ups and double-clicks over rows are raised
' again as item events carrying the row, its index and its rectangle.
Imports System.Runtime.InteropServices
Imports System.Collections.Generic
Imports System.Drawing

Namespace Controls

    Public MustInherit Class ExpandoListBox
        Inherits ListBox

        ''' <summary>
        ''' Measured from the top-left corner of a row. It starts empty, and an empty rectangle
        ''' contains no point, so no click toggles anything until a derived class sets
        ''' ToggleRectangle.
        ''' </summary>
        Private _ToggleRectangle As New Rectangle
        ''' <summary>
        ''' WithEvents lets the Handles clauses below receive the list's events; the field is never
        ''' reassigned, so those handlers stay attached for the control's lifetime.
        ''' </summary>
        Private WithEvents _Items As New ExpandoItemList
        Public Event ItemDoubleClick(ByVal sender As ExpandoListBox, ByVal e As MouseEventArgs)
        Public Event ItemMouseUp(ByVal sender As ExpandoListBox, ByVal e As MouseEventArgs)
        ''' <summary>
        ''' The Win32 left-button-down message, intercepted in WndProc to detect toggle clicks.
        ''' </summary>
        Private Const WM_LBUTTONDOWN As Integer = &H201

        Public Sub New()
            MyBase.New()

            ' With OwnerDrawVariable the base list asks for each row's height and drawing through
            ' MeasureItem and DrawItem; ResizeRedraw repaints the whole control on resize.
            DoubleBuffered = True
            SetStyle(ControlStyles.ResizeRedraw, True)
            DrawMode = Windows.Forms.DrawMode.OwnerDrawVariable
        End Sub

        Public Shadows ReadOnly Property Items() As ExpandoItemList
            Get
                Return _Items
            End Get
        End Property
        ''' <summary>
        ''' Reading gives Nothing and assignments are dropped; the binding to _Items is set only
        ''' through MyBase.DataSource inside this class.
        ''' </summary>
        Public Shadows Property DataSource() As Object
            Get
                Return Nothing
            End Get
            Set(ByVal value As Object)
            End Set
        End Property
        Public Shadows Property SelectedItem() As ExpandoListItem
            Get
                Return CType(MyBase.SelectedItem, ExpandoListItem)
            End Get
            Set(ByVal value As ExpandoListItem)
                MyBase.SelectedItem = value
            End Set
        End Property
        Public Shadows Property SelectedValue() As Object
            Get
                If MyBase.SelectedItem Is Nothing Then Return Nothing
                Return DirectCast(MyBase.SelectedItem, ExpandoListItem).Value
            End Get
            Set(ByVal value As Object)
                ' Values are compared by reference with Is, and the loop does not stop at a match,
                ' so when several items hold the same object the last one is selected; with no
                ' match the selection is left as it was.
                For Each item As ExpandoListItem In Items
                    If item.Value Is value Then
                        MyBase.SelectedItem = item
                    End If
                Next
            End Set
        End Property
        ''' <summary>
        ''' Setting the binding to Nothing before _Items forces the base list to rebuild its rows
        ''' from the changed list; BeginUpdate holds painting until both assignments are done.
        ''' </summary>
        Protected Sub _Items_ItemAdded(ByVal sender As ExpandoItemList, ByVal e As ExpandoItemList.ItemAddedEventArgs) _
          Handles _Items.ItemAdded

            BeginUpdate()
            MyBase.DataSource = Nothing
            MyBase.DataSource = _Items
            EndUpdate()
        End Sub
        ''' <summary>
        ''' Replacing an item goes through the same full rebind as adding one.
        ''' </summary>
        Protected Sub _Items_ItemChanged(ByVal sender As ExpandoItemList, ByVal e As ExpandoItemList.ItemChangedEventArgs) _
          Handles _Items.ItemChanged

            BeginUpdate()
            MyBase.DataSource = Nothing
            MyBase.DataSource = _Items
            EndUpdate()
        End Sub
        Protected Sub _Items_ItemRemoved(ByVal sender As ExpandoItemList, ByVal e As ExpandoItemList.ItemRemovedEventArgs) _
          Handles _Items.ItemRemoved

            BeginUpdate()
            ' Keeps the same row selected after a removal by moving any selection below the
            ' removed row up by one, using the position the row had. Example: removing index 2
            ' while index 5 is selected selects 4. When the selected row itself goes, the row
            ' that takes its place is selected, or the one above when it was the last.
            Dim currindex As Integer = SelectedIndex
            If currindex > e.Index Then
                currindex -= 1
            End If
            ' With no selection, -1 passes through unchanged, and once the list is empty Count - 1
            ' is also -1, so the list ends up with nothing selected.
            currindex = Math.Min(currindex, _Items.Count - 1)
            ' The base list keeps a position in _Items and selects it again on rebinding; the
            ' refresh brings it within the shorter list first.
            If DataManager IsNot Nothing Then DataManager.Refresh()
            MyBase.DataSource = Nothing
            MyBase.DataSource = _Items
            SelectedIndex = currindex
            EndUpdate()
        End Sub
        Protected Function ItemFromPoint() As ExpandoListItem
            ' Reads the cursor at call time, which can differ from the location carried by a mouse
            ' event that is being handled.
            Dim point As Point = PointToClient(Control.MousePosition)
            Return ItemFromPoint(point)
        End Function
        Protected Function ItemFromPoint(ByVal p As Point) As ExpandoListItem
            ' Precondition: the point must lie over a row. For -1 the list indexer throws
            ' ArgumentOutOfRangeException.
            Dim index As Integer = ItemIndexFromPoint(p)
            Return Items(index)
        End Function
        Protected Function ItemIndexFromPoint() As Integer
            Dim point As Point = PointToClient(Control.MousePosition)
            Return ItemIndexFromPoint(point)
        End Function
        Protected Function ItemIndexFromPoint(ByVal p As Point) As Integer
            ' Scans every row in order and returns the first rectangle containing the point, so
            ' cost grows with the item count; an empty list or a point below the last row gives
            ' -1.
            For i As Integer = 0 To Items.Count - 1
                Dim rect As Rectangle = GetItemRectangle(i)
                If rect.Contains(p) Then
                    Return i
                End If
            Next
            Return -1
        End Function
        Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
            ' Uses the cursor position now rather than e.Location, matching the test in WndProc.
            Dim point As Point = PointToClient(Control.MousePosition)
            Dim index As Integer = ItemIndexFromPoint(point)
            Dim rect As Rectangle
            ' Off any row, rect stays the empty Rectangle, so the offset below is by 0,0 and the
            ' index test fails first anyway.
            If index >= 0 Then rect = GetItemRectangle(index)
            Dim toggleRect As Rectangle = _ToggleRectangle
            toggleRect.Offset(rect.X, rect.Y)

            ' Tested as in WndProc: ToggleRectangle offset to the row under the pointer, and on
            ' a Parent row only. A hit skips both ItemMouseUp and MyBase.OnMouseUp.
            If index >= 0 AndAlso toggleRect.Contains(point) AndAlso Items(index).Type = ExpandoListItemType.Parent Then
            Else
                ' ItemMouseUp is raised before MyBase.OnMouseUp, so item handlers run before
                ' ordinary MouseUp subscribers.
                If index >= 0 Then
                    OnItemMouseUp(New MouseEventArgs(point, rect, index, Items(index), e.Button))
                End If
                MyBase.OnMouseUp(e)
            End If
        End Sub
        Protected Overridable Sub OnItemMouseUp(ByVal e As MouseEventArgs)
            ' The hidden ItemMouseUpEvent field that Visual Basic creates for the event is Nothing
            ' until a handler is attached.
            If Not ItemMouseUpEvent Is Nothing Then
                RaiseEvent ItemMouseUp(Me, e)
            End If
        End Sub
        Protected Overrides Sub OnMouseDoubleClick(ByVal e As System.Windows.Forms.MouseEventArgs)
            Dim point As Point = PointToClient(Control.MousePosition)
            Dim index As Integer = ItemIndexFromPoint(point)
            ' A double-click on a row raises ItemDoubleClick before the base DoubleClick handling;
            ' off the rows only the base runs.
            If index >= 0 Then
                Dim rect As Rectangle = GetItemRectangle(index)
                OnItemDoubleClick(New MouseEventArgs(point, rect, index, Items(index), e.Button))
            End If
            MyBase.OnMouseDoubleClick(e)
        End Sub
        Protected Overridable Sub OnItemDoubleClick(ByVal e As MouseEventArgs)
            If Not ItemDoubleClickEvent Is Nothing Then
                RaiseEvent ItemDoubleClick(Me, e)
            End If
        End Sub
        ''' <summary>
        ''' Ignores items that are not Parent. Flipping ChildrenVisible sets Visible on each direct
        ''' child, and the handler call rebuilds the rows. Passing Nothing works because
        ''' _Items_ItemAdded never reads its arguments; its BeginUpdate pair nests inside this one.
        ''' </summary>
        Private Sub ToggleChildren(ByVal item As ExpandoListItem)
            If item.Type <> ExpandoListItemType.Parent Then Return
            item.ChildrenVisible = Not item.ChildrenVisible
            BeginUpdate()
            _Items_ItemAdded(Nothing, Nothing)
            EndUpdate()
        End Sub
        Protected Property ToggleRectangle() As Rectangle
            Get
                Return _ToggleRectangle
            End Get
            Set(ByVal Value As Rectangle)
                _ToggleRectangle = Value
            End Set
        End Property
        ''' <summary>
        ''' Marks every typed character handled and skips the base handler, so KeyPress subscribers
        ''' are never called.
        ''' </summary>
        Protected Overrides Sub OnKeyPress(ByVal e As System.Windows.Forms.KeyPressEventArgs)
            e.Handled = True
        End Sub
        Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
            If m.Msg = WM_LBUTTONDOWN Then
                Dim point As Point = PointToClient(Control.MousePosition)
                Dim index As Integer = ItemIndexFromPoint(point)
                If index >= 0 Then
                    Dim item As ExpandoListItem = Items(index)
                    Dim rect As Rectangle = GetItemRectangle(index)
                    Dim toggleRect As Rectangle = _ToggleRectangle
                    toggleRect.Offset(rect.X, rect.Y)
                    ' Uses the same row-relative test as OnMouseUp: ToggleRectangle is shifted to
                    ' the row's origin. For example, a rectangle at (2,2) sized 10x10 on a row
                    ' starting at y=40 covers y 42 to 51.
                    If toggleRect.Contains(point) And item.Type = ExpandoListItemType.Parent Then
                        ToggleChildren(item)
                        ' Returning without MyBase.WndProc keeps the press from the native list
                        ' box, so a toggle click does not change the selection; Result zero
                        ' reports the message as processed.
                        m.Result = IntPtr.Zero
                        Return
                    End If
                End If
            End If
            MyBase.WndProc(m)
        End Sub
        ''' <summary>
        ''' None is the type of a newly created item; AddChild turns the receiving item into Parent
        ''' and the new item into Child.
        ''' </summary>
        Public Enum ExpandoListItemType
            None
            Parent
            Child
        End Enum
        ''' <summary>
        ''' Inside ExpandoListBox the bare name MouseEventArgs means this class, which is why the
        ''' overrides spell out the Windows Forms type. Location and ItemRectangle are in client
        ''' coordinates.
        ''' </summary>
        Public Class MouseEventArgs
            Private _Location As Point
            Private _Item As ExpandoListItem
            Private _ItemRectangle As Rectangle
            Private _ItemIndex As Integer
            Private _Button As MouseButtons

            Public Sub New(ByVal location As Point, ByVal itemRect As Rectangle, ByVal itemIndex As Integer, _
              ByVal item As ExpandoListItem, ByVal button As MouseButtons)

                _Location = location
                _ItemRectangle = itemRect
                _Item = item
                _ItemIndex = itemIndex
                _Button = button
            End Sub
            Public Property Location() As Point
                Get
                    Return _Location
                End Get
                Set(ByVal Value As Point)
                    _Location = Value
                End Set
            End Property
            Public Property Item() As ExpandoListItem
                Get
                    Return _Item
                End Get
                Set(ByVal Value As ExpandoListItem)
                    _Item = Value
                End Set
            End Property
            Public Property ItemRectangle() As Rectangle
                Get
                    Return _ItemRectangle
                End Get
                Set(ByVal Value As Rectangle)
                    _ItemRectangle = Value
                End Set
            End Property
            Public Property ItemIndex() As Integer
                Get
                    Return _ItemIndex
                End Get
                Set(ByVal Value As Integer)
                    _ItemIndex = Value
                End Set
            End Property
            Public Property Button() As MouseButtons
                Get
                    Return _Button
                End Get
                Set(ByVal value As MouseButtons)
                    _Button = value
                End Set
            End Property
        End Class 'MouseEventArgs
        ''' <summary>
        ''' Wraps one value and links it to the list that holds it, to its parent item and to its
        ''' children. Each child sits both in _Children and in the parent list, and ItemRemoved on
        ''' the parent list keeps _Children in step.
        ''' </summary>
        Public Class ExpandoListItem
            Private _ParentList As ExpandoItemList
            Private _Value As Object
            Private _Index As Integer
            Private _Type As ExpandoListItemType
            Private _Parent As ExpandoListItem
            ''' <summary>
            ''' Holds the same child objects that also sit in ParentList; it drives ChildrenVisible
            ''' and RemoveChild's lookup by value.
            ''' </summary>
            Private _Children As New ExpandoItemList
            ''' <summary>
            ''' New items start visible with children shown, so the first toggle hides the children.
            ''' </summary>
            Private _ChildrenVisible As Boolean = True
            Private _Visible As Boolean = True

            Public Sub New(ByVal value As Object)
                _Value = value
            End Sub
            ''' <summary>
            ''' Precondition: this item must already be in an ExpandoItemList, because becoming
            ''' Parent subscribes to _ParentList and the child is added to it. Setting the child's
            ''' Type to Child before it has a ParentList works, because the Type setter only touches
            ''' the list for Parent.
            ''' </summary>
            Public Sub AddChild(ByVal value As Object)
                Dim child As New ExpandoListItem(value)
                child.Parent = Me
                child.Type = ExpandoListBox.ExpandoListItemType.Child
                ' Setting Parent again would only unsubscribe and resubscribe the same handler;
                ' the check skips that.
                If _Type <> ExpandoListBox.ExpandoListItemType.Parent Then
                    Type = ExpandoListBox.ExpandoListItemType.Parent
                End If
                ' The child is added to _Children first, so its ParentList and Index end up
                ' referring to the parent list, where it is appended at the end, not directly
                ' under this item.
                _Children.Add(child)
                _ParentList.Add(child)
            End Sub
            Public Sub RemoveChild(ByVal value As Object)
                For Each child As ExpandoListItem In _Children
                    If child.Value Is value Then
                        ' Removing from the parent list fires ItemRemoved, and
                        ' _ParentList_ItemRemoved then takes the child out of _Children while this
                        ' loop is still enumerating it. The immediate Return keeps the loop from
                        ' advancing over the changed collection. Only the first child with that
                        ' value is removed.
                        _ParentList.Remove(child)
                        Return
                    End If
                Next
            End Sub
            Public Sub _ParentList_ItemRemoved(ByVal sender As ExpandoItemList, ByVal e As ExpandoItemList.ItemRemovedEventArgs)
                ' Runs for every removal from the parent list, including items that are not
                ' children of this one; the Contains test ignores those.
                If _Children.Contains(e.Item) Then
                    _Children.Remove(e.Item)
                End If
            End Sub
            Public Property ParentList() As ExpandoItemList
                Get
                    Return _ParentList
                End Get
                Set(ByVal value As ExpandoItemList)
                    _ParentList = value
                End Set
            End Property
            Public Property Value() As Object
                Get
                    Return _Value
                End Get
                Set(ByVal value As Object)
                    _Value = value
                End Set
            End Property
            Public Property Index() As Integer
                Get
                    Return _Index
                End Get
                Set(ByVal Value As Integer)
                    _Index = Value
                End Set
            End Property
            Public Property Type() As ExpandoListItemType
                Get
                    Return _Type
                End Get
                Set(ByVal Value As ExpandoListItemType)
                    ' Keeps exactly one subscription while the type is Parent: leaving Parent
                    ' unsubscribes, entering it subscribes. It uses whichever ParentList is
                    ' current, so ParentList must not be Nothing, and a later change of ParentList
                    ' leaves the handler on the old list.
                    If _Type = ExpandoListItemType.Parent Then
                        RemoveHandler _ParentList.ItemRemoved, AddressOf _ParentList_ItemRemoved
                    End If
                    _Type = Value
                    If _Type = ExpandoListItemType.Parent Then
                        AddHandler _ParentList.ItemRemoved, AddressOf _ParentList_ItemRemoved
                    End If
                End Set
            End Property
            Public Property Parent() As ExpandoListItem
                Get
                    Return _Parent
                End Get
                Set(ByVal Value As ExpandoListItem)
                    _Parent = Value
                End Set
            End Property
            Public Property ChildrenVisible() As Boolean
                Get
                    Return _ChildrenVisible
                End Get
                Set(ByVal Value As Boolean)
                    _ChildrenVisible = Value
                    ' Only direct children change; the Visible setter does not pass the flag
                    ' further down.
                    For Each child As ExpandoListItem In _Children
                        child.Visible = _ChildrenVisible
                    Next
                End Set
            End Property
            Public Property Visible() As Boolean
                Get
                    Return _Visible
                End Get
                Set(ByVal Value As Boolean)
                    ' A plain flag: rows stay bound to the control whatever its value, and only
                    ' code that reads Visible is affected.
                    _Visible = Value
                End Set
            End Property
        End Class 'ExpandoListItem
        ''' <summary>
        ''' Members are Shadows, not overrides, so calls made through a List(Of ExpandoListItem) or
        ''' interface reference reach the base methods directly. Those calls set neither Index nor
        ''' ParentList and raise no events.
        ''' </summary>
        Public Class ExpandoItemList
            Inherits List(Of ExpandoListItem)
            Public Event ItemAdded As ItemAddedEventHandler
            Public Event ItemChanged As ItemChangedEventHandler
            Public Event ItemRemoved As ItemRemovedEventHandler

            Public Sub New()
            End Sub
            Public Sub New(ByVal collection As IEnumerable(Of ExpandoListItem))
                ' Each item goes through Add, so its Index and ParentList point at this new list.
                For Each item As ExpandoListItem In collection
                    Add(item)
                Next
            End Sub
            Public Shadows Function IndexOf(ByVal item As ExpandoListItem) As Integer
                Return MyBase.IndexOf(item)
            End Function
            ''' <summary>
            ''' Returns the current position of the first item holding the value, or -1 when nothing
            ''' matches.
            ''' </summary>
            Public Shadows Function IndexOf(ByVal itemValue As Object) As Integer
                For Each i As ExpandoListItem In Me
                    ' Matches by reference, so an equal but distinct value object is not found.
                    If i.Value Is itemValue Then
                        Return IndexOf(i)
                    End If
                Next
                Return -1
            End Function
            Public Shadows Sub Insert(ByVal index As Integer, ByVal item As ExpandoListItem)
                MyBase.Insert(index, item)
                ' Only the inserted item gets its Index. For example, inserting at 0 into [a, b]
                ' leaves a.Index at 0 although a now sits at 1; IndexOf gives current positions.
                item.Index = index
                item.ParentList = Me
                OnItemAdded(item)
            End Sub
            Public Shadows Sub RemoveAt(ByVal index As Integer)
                ' Reading first makes a bad index throw before anything changes and captures the
                ' item for the event.
                Dim removedItem As ExpandoListItem = Me(index)
                MyBase.RemoveAt(index)
                OnItemRemoved(removedItem, index)
            End Sub
            Default Public Shadows Property Item(ByVal index As Integer) As ExpandoListItem
                Get
                    Return MyBase.Item(index)
                End Get
                Set(ByVal Value As ExpandoListItem)
                    ' The replaced item keeps its old ParentList and Index and is handed to
                    ' ItemChanged as OldItem.
                    Dim previousItem As ExpandoListItem = MyBase.Item(index)
                    MyBase.Item(index) = Value
                    Value.Index = index
                    Value.ParentList = Me
                    OnItemChanged(previousItem, Value)
                End Set
            End Property
            Default Public Shadows Property Item(ByVal itemValue As Object) As ExpandoListItem
                Get
                    ' Precondition: the value must be present; otherwise IndexOf returns -1 and
                    ' the base indexer throws.
                    Return MyBase.Item(IndexOf(itemValue))
                End Get
                Set(ByVal Value As ExpandoListItem)
                    ' Goes through the integer indexer, so Index, ParentList and ItemChanged are
                    ' handled there.
                    Item(IndexOf(itemValue)) = Value
                End Set
            End Property
            Public Shadows Function Add(ByVal value As Object) As ExpandoListItem
                ' An ExpandoListItem passed through a variable typed Object also lands here and
                ' gets wrapped in a new item.
                Dim newItem As New ExpandoListItem(value)
                Add(newItem)
                Return newItem
            End Function
            Public Shadows Sub Add(ByVal item As ExpandoListItem)
                MyBase.Add(item)
                ' Uses the first occurrence, so adding an item already present records the earlier
                ' position. For example, adding a again to [a, b] appends it at 2 but sets Index
                ' to 0.
                item.Index = IndexOf(item)
                item.ParentList = Me
                OnItemAdded(item)
            End Sub
            Public Shadows Sub Clear()
                ' The copy is taken before clearing, so each ItemRemoved still carries its item
                ' and the position it had.
                Dim removedItems As New List(Of ExpandoListItem)(Me)
                MyBase.Clear()
                ' ItemRemoved fires for each item once the list is empty, with the position the
                ' item had.
                For index As Integer = 0 To removedItems.Count - 1
                    OnItemRemoved(removedItems(index), index)
                Next
            End Sub
            Public Shadows Function Contains(ByVal item As ExpandoListItem) As Boolean
                Return MyBase.Contains(item)
            End Function
            Public Shadows Sub CopyTo(ByVal array() As ExpandoListItem, ByVal arrayIndex As Integer)
                MyBase.CopyTo(array, arrayIndex)
            End Sub
            ''' <summary>
            ''' Returns the Boolean result boxed as Object, False when no value matches; only the
            ''' first match is removed. Exit For is required because Remove has already changed the
            ''' list being enumerated.
            ''' </summary>
            Public Shadows Function Remove(ByVal value As Object) As Object
                Dim result As Boolean
                For Each item As ExpandoListItem In Me
                    If item.Value Is value Then
                        result = Remove(item)
                        Exit For
                    End If
                Next
                Return result
            End Function
            Public Shadows Function Remove(ByVal item As ExpandoListItem) As Boolean
                ' The position is read before removal, while the item is still in the list;
                ' ItemRemoved fires only when something was actually removed.
                Dim index As Integer = MyBase.IndexOf(item)
                Dim result As Boolean = MyBase.Remove(item)
                If result Then
                    OnItemRemoved(item, index)
                End If
                Return result
            End Function
            ''' <summary>
            ''' Each On… method runs after the list has changed, so handlers such as the control's
            ''' rebind see the new contents.
            ''' </summary>
            Protected Sub OnItemAdded(ByVal item As ExpandoListItem)
                If Not ItemAddedEvent Is Nothing Then
                    RaiseEvent ItemAdded(Me, New ItemAddedEventArgs(item))
                End If
            End Sub
            Protected Sub OnItemChanged(ByVal previousItem As ExpandoListItem, ByVal newItem As ExpandoListItem)
                If Not ItemChangedEvent Is Nothing Then
                    RaiseEvent ItemChanged(Me, New ItemChangedEventArgs(previousItem, newItem))
                End If
            End Sub
            Protected Sub OnItemRemoved(ByVal item As ExpandoListItem, ByVal index As Integer)
                If Not ItemRemovedEvent Is Nothing Then
                    RaiseEvent ItemRemoved(Me, New ItemRemovedEventArgs(item, index))
                End If
            End Sub
            Public Delegate Sub ItemAddedEventHandler(ByVal sender As ExpandoItemList, ByVal e As ItemAddedEventArgs)
            Public Delegate Sub ItemRemovedEventHandler(ByVal sender As ExpandoItemList, ByVal e As ItemRemovedEventArgs)
            Public Delegate Sub ItemChangedEventHandler(ByVal sender As ExpandoItemList, ByVal e As ItemChangedEventArgs)
            Public Class ItemChangedEventArgs
                Inherits EventArgs
                Protected _OldItem As ExpandoListItem
                Protected _NewItem As ExpandoListItem

                Public Sub New(ByVal oldItem As ExpandoListItem, ByVal newItem As ExpandoListItem)
                    _OldItem = oldItem
                    _NewItem = newItem
                End Sub
                Public ReadOnly Property OldItem() As ExpandoListItem
                    Get
                        Return _OldItem
                    End Get
                End Property
                Public ReadOnly Property NewItem() As ExpandoListItem
                    Get
                        Return _NewItem
                    End Get
                End Property
            End Class 'ItemChangedEventArgs
            Public Class ItemAddedEventArgs
                Inherits EventArgs
                Protected _ItemAdded As ExpandoListItem
                Public Sub New(ByVal itemAdded As ExpandoListItem)
                    _ItemAdded = itemAdded
                End Sub
                Public ReadOnly Property ItemAdded() As ExpandoListItem
                    Get
                        Return _ItemAdded
                    End Get
                End Property
            End Class 'ItemAddedEventArgs
            Public Class ItemRemovedEventArgs
                Inherits EventArgs
                Protected _Item As ExpandoListItem
                ''' <summary>
                ''' Also used by the control to shift its selection after a removal.
                ''' </summary>
                Protected _Index As Integer
                Public Sub New(ByVal item As ExpandoListItem, ByVal index As Integer)
                    _Item = item
                    _Index = index
                End Sub
                Public ReadOnly Property Item() As ExpandoListItem
                    Get
                        Return _Item
                    End Get
                End Property
                ''' <summary>The position the item had in the list when it was removed.</summary>
                Public ReadOnly Property Index() As Integer
                    Get
                        Return _Index
                    End Get
                End Property
            End Class 'ItemRemovedEventArgs
        End Class 'ExpandoItemList
    End Class
End Namespace
