' Wraps .NET ListView items and subitems in objects that follow the VB6 ListItem and ListSubItem
' model, with 1-based indexes, string keys and 1-based image-list indexes. VB6ListItems sits over
' the list view's Items collection: its Add creates the .NET item, inserts it, wraps it in a
' VB6ListItem and registers the pair with UpdateTables so lookups by index, key or .NET item all
' resolve. Each VB6ListItem builds its own VB6ListSubItems over the same .NET SubItems collection.
' When the parent list view is sorted, text changes call SetSortingOrder, and ItemList may be
' rebuilt so numeric lookups follow display order. The CType operators let each wrapper pass
' through VB6Variant-typed code.
Imports VBLibrary.MSComctlLib
Imports VBGeneration
Imports System.Drawing.Imaging
Imports System.Collections.Generic

<VB6Object("MSComctlLib.ListItem", DefaultMember:="Text")> _
Public Class VB6ListItem
    Inherits VB6ControlItemBase(Of VB6ListItems, System.Windows.Forms.ListViewItem)


#Region "Fields"
    ''' <summary>
    ''' Created once in the constructor over this item's .NET SubItems, so subitem wrappers and this
    ''' item always share one underlying collection.
    ''' </summary>
    Private ReadOnly _listSubItems As VB6ListSubItems
    ''' <summary>
    ''' Holds the value exactly as assigned (numeric 1-based index or string key), because the .NET
    ''' item keeps only the converted index or key.
    ''' </summary>
    Private _icon As Object
    ''' <summary>
    ''' Returned by Key; set only through ChangeItemKey, so this field and the collection's key
    ''' table hold the same value.
    ''' </summary>
    Private _key As String = ""
    Private _smallIcon As Object
#End Region

#Region "CTORs"
    Friend Sub New(ByVal item As System.Windows.Forms.ListViewItem, ByVal collection As VB6ListItems)
        MyBase.New(item, collection)
        ' The subitem collection takes this wrapper, so it must be built after MyBase.New has
        ' stored the .NET item that it reads SubItems from.
        Me._listSubItems = New VB6ListSubItems(Me)

        ' let the subitems keep their own style
        item.UseItemStyleForSubItems = False
    End Sub
#End Region

#Region "Properties"

    Public Property Bold() As Boolean
        Get
            ' Uses the item font, or the list view font when the item has none, so Bold reflects
            ' what is actually drawn.
            Return Me.GetFont().Bold
        End Get
        Set(ByVal value As Boolean)
            ' Only builds a new Font when the state changes; the new font keeps every other style
            ' bit of the current one and only adds or clears Bold.
            If value <> Bold Then
                Dim fnt As Font = Me.GetFont()
                If value Then
                    Me.Object.Font = New Font(fnt, fnt.Style Or FontStyle.Bold)
                Else
                    Me.Object.Font = New Font(fnt, fnt.Style And Not FontStyle.Bold)
                End If
            End If
        End Set
    End Property
    Public Property Checked() As Boolean
        Get
            Return Me.Object.Checked
        End Get
        Set(ByVal value As Boolean)
            Me.Object.Checked = value
        End Set
    End Property
    Public Property ForeColor() As System.Drawing.Color
        Get
            Return Me.Object.ForeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            Me.Object.ForeColor = value
        End Set
    End Property
    <Obsolete("A propriedade Ghosted não é suportada e sempre retorna False. Atribuir um valor diferente dispara uma exceção."), _
     VB6Annotation(WarningID:=VB6WarningID.ListView_Ghosted)> _
    Public Property Ghosted() As Boolean
        Get
            ' The getter always reports False; a setter call with False is accepted silently, and
            ' only True reaches UnsupportedMember.
            Return False
        End Get
        Set(ByVal value As Boolean)
            If value Then
                VB6Errors.UnsupportedMember(Me, "A propriedade Ghosted não é suportada e sempre retorna False. Atribuir um valor diferente dispara uma exceção.")
            End If
        End Set
    End Property
    Public ReadOnly Property Height() As Single
        Get
            ' Bounds height is in pixels and is converted into the parent control's scale units.
            Return VB6Utils.FromPixelY(Me.Collection.ParentControl, Me.Object.Bounds.Height, True, False)
        End Get
    End Property
    Public Property Icon() As Object
        Get
            Return _icon
        End Get
        Set(ByVal value As Object)
            ' check for index out of range
            VB6ImageList.CheckImageIndex(Me.Collection.ParentControl.Icons, value, Not Me.Collection.ParentControl.ObjectIsInitializing())
            _icon = value
            ' A string is used as an image key; any other value is taken as a 1-based VB6 index,
            ' so Icon = 3 sets ImageIndex 2.
            If TypeOf value Is String Then
                Me.Object.ImageKey = CStr(value)
            Else
                Me.Object.ImageIndex = CInt(value) - 1
            End If
        End Set
    End Property
    Public Overrides ReadOnly Property Index() As Int16
        Get
            ' Position is computed by the collection on every read, so it follows inserts and
            ' removals.
            Return Me.Collection.GetItemIndex(Me)
        End Get
    End Property
    Public Overrides Property Key() As String
        Get
            Return _key
        End Get
        Set(ByVal value As String)
            ' ChangeItemKey updates the collection's key table and returns the key to store here.
            _key = Me.Collection.ChangeItemKey(Me, value)
        End Set
    End Property
    Public Property Left() As Single
        Get
            Return VB6Utils.FromPixelX(Me.Collection.ParentControl, Me.Object.Position.X, False)
        End Get
        Set(ByVal value As Single)
            ' Only X changes; the current Y is kept, and the value is converted from the parent's
            ' scale units to pixels.
            Me.Object.Position = New System.Drawing.Point(VB6Utils.ToPixelX(Me.Collection.ParentControl, value, False), Me.Object.Position.Y)
        End Set
    End Property
    Public ReadOnly Property ListSubItems() As VB6ListSubItems
        Get
            Return _listSubItems
        End Get
    End Property
    Public Property Selected() As Boolean
        Get
            Return Me.Object.Selected
        End Get
        Set(ByVal value As Boolean)
            Me.Object.Selected = value
            ' Selecting also moves focus to this item; deselecting leaves focus where it is.
            If value Then
                Me.Object.Focused = True
            End If
        End Set
    End Property
    Public Property SmallIcon() As Object
        Get
            Return _smallIcon
        End Get
        Set(ByVal value As Object)
            ' check for index out of range
            VB6ImageList.CheckImageIndex(Me.Collection.ParentControl.SmallIcons, value, Not Me.Collection.ParentControl.ObjectIsInitializing())
            ' Stored as given, then mapped the same way as Icon: string to ImageKey, anything else
            ' minus one to ImageIndex.
            _smallIcon = value
            If TypeOf value Is String Then
                Me.Object.ImageKey = CStr(value)
            Else
                Me.Object.ImageIndex = CInt(value) - 1
            End If
        End Set
    End Property
    Public Property SubItems(ByVal index As Integer) As String
        Get
            ' Valid indexes run from 1 to ColumnHeaders.Count - 1, because .NET SubItems(0) is the
            ' item's own text; with 4 headers only 1, 2 and 3 pass.
            If index <= 0 OrElse index >= Me.Collection.ParentControl.ColumnHeaders.Count Then
                VB6Errors.InvalidPropertyValue(Nothing)
            End If
            ' A column that has never been filled is read as an empty string without creating
            ' subitems.
            If index >= Me.Object.SubItems.Count Then
                Return ""
            Else
                Return Me.Object.SubItems(index).Text
            End If
        End Get
        Set(ByVal value As String)
            ' Normalised before the range check so every stored text goes through FixNullString.
            value = FixNullString(value)

            If index <= 0 OrElse index >= Me.Collection.ParentControl.ColumnHeaders.Count Then
                VB6Errors.InvalidPropertyValue(Nothing)
                Return
            End If

            ' Pads with empty subitems so the new text lands at the requested column. Example:
            ' Count is 1 and index is 3, so the loop adds positions 1 and 2 empty and the final
            ' Add puts the text at position 3.
            If Me.Object.SubItems.Count <= index Then
                ' this item was missing one or more SubItem's, add those missing items
                For i As Integer = Me.Object.SubItems.Count To index - 1
                    ListSubItems.Add(-1)
                Next

                ' add the last item with its text
                ListSubItems.Add(-1, Nothing, value)
            Else
                ' just change the text of this item
                Me.Object.SubItems(index).Text = value
            End If
        End Set
    End Property
    Public Property Tag() As Object
        Get
            Return Me.Object.Tag
        End Get
        Set(ByVal value As Object)
            Me.Object.Tag = value
        End Set
    End Property
    Public Property Text() As String
        Get
            Return Me.Object.Text
        End Get
        Set(ByVal value As String)
            ' Captured before the overwrite because an empty old text (as for an item just created
            ' by Add) means ItemList must be reordered.
            Dim oldText As String = Me.Object.Text

            Me.Object.Text = FixNullString(value)
            Dim VB6ListviewObj As VB6ListView = Me.Collection.ParentControl
            ' SortKey 0 means sorting by the item text itself; subitem columns are handled in
            ' VB6ListSubItem.Text.
            If VB6ListviewObj.Sorted AndAlso VB6ListviewObj.SortKey = 0 Then
                VB6ListviewObj.SetSortingOrder()

                ' the table must be rebuilt if the item was just added or if the old first subitem's
                ' text was empty.
                If String.IsNullOrEmpty(oldText) Then Me.Collection.RebuildSortedItemTable()
            End If
        End Set
    End Property
    Public Property ToolTipText() As String
        Get
            Return Me.Object.ToolTipText
        End Get
        Set(ByVal value As String)
            Me.Object.ToolTipText = value
        End Set
    End Property
    Public Property Top() As Single
        Get
            Return VB6Utils.FromPixelY(Me.Collection.ParentControl, Me.Object.Position.Y, False, False)
        End Get
        Set(ByVal value As Single)
            Me.Object.Position = New System.Drawing.Point(Me.Object.Position.X, VB6Utils.ToPixelY(Me.Collection.ParentControl, value, False, False))
        End Set
    End Property
    Public ReadOnly Property Width() As Single
        Get
            ' Bounds width is in pixels and is converted into the parent control's scale units.
            Return VB6Utils.FromPixelX(Me.Collection.ParentControl, Me.Object.Bounds.Width, True)
        End Get
    End Property
#End Region

#Region "Methods"
    <Obsolete("O método CreateDrawImage não é suportado e uma chamada a ele dispara uma exceção."), _
     VB6Annotation(WarningID:=VB6WarningID.TreeView_CreateDragImage)> _
    Public Function CreateDragImage() As Image
        VB6Errors.UnsupportedMember(Me, "O método CreateDrawImage não é suportado e uma chamada a ele dispara uma exceção.")
        Return Nothing
    End Function
    Public Sub EnsureVisible()
        Me.Object.EnsureVisible()
    End Sub

    Private Function GetFont() As Font
        Dim fnt As Font = Me.Object.Font
        ' An item without its own font draws with the list view font, so Bold reads and builds
        ' from that.
        If fnt Is Nothing Then fnt = Me.Object.ListView.Font
        Return fnt
    End Function

    ''' <summary>
    ''' Wraps the item for code that passes VB6Variant values; the reverse operator unwraps it.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As VB6ListItem) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6ListItem)(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6ListItem
        Return VB6Variant.ConvertToType(Of VB6ListItem)(var)
    End Operator
#End Region

End Class

<VB6Object("MSComctlLib.ListItems", DefaultMember:="Item")> _
Public Class VB6ListItems
    Inherits VB6ControlItemCollectionBase(Of VB6ListView, VB6ListItem, _
                                                ListView.ListViewItemCollection, System.Windows.Forms.ListViewItem)

    ' ------------------------------------------------------- Constructor

    Friend Sub New(ByVal control As VB6ListView)
        ' The base index is 1, so VB6 indexes start at 1 while .NET positions start at 0.
        MyBase.New(control, control.ListView.Items, 1)
    End Sub

#Region "Methods"
    Public Function Add(Optional ByVal index As Int32 = -1, Optional ByVal key As String = Nothing, Optional ByVal text As String = Nothing, Optional ByVal icon As Object = 0, Optional ByVal smallIcon As Object = 0) As VB6ListItem
        ' Runs before any .NET item is created, so an index or key that OnAddItem rejects leaves
        ' the list view unchanged.
        Me.OnAddItem(index, key)

        ' Reassigns each image list property to itself, so its setter runs again before icons are
        ' assigned to the new item.
        Me.ParentControl.Icons = Me.ParentControl.Icons
        Me.ParentControl.SmallIcons = Me.ParentControl.SmallIcons

        icon = VB6Utils.ConvertImageListIndex(icon, True)
        smallIcon = VB6Utils.ConvertImageListIndex(smallIcon, True)

        Dim item As New System.Windows.Forms.ListViewItem()

        ' add the item to the collection
        If index = -1 Then
            Me.Collection.Add(item)
        Else
            ' Converts the 1-based VB6 position to a .NET position: index 3 inserts at position 2.
            Me.Collection.Insert(index - BaseIndex, item)
        End If

        ' Properties are set only after the .NET item is in the list view, because the Text, Icon
        ' and Key setters read the parent control through the collection.
        Dim vb6item As New VB6ListItem(item, Me)

        If text IsNot Nothing Then vb6item.Text = text
        If key IsNot Nothing Then vb6item.Key = key
        If icon IsNot Nothing Then vb6item.Icon = icon
        If smallIcon IsNot Nothing Then vb6item.SmallIcon = smallIcon

        ' Registers at the .NET item's actual position plus one, which is where the item sits
        ' after the insert.
        Me.UpdateTables(item.Index + BaseIndex, item, vb6item)

        ' if this is the first item, select it
        If Me.Collection.Count = 1 Then item.Selected = True

        Return vb6item
    End Function

    Friend Overrides Function FindItem(ByVal indexOrKey As Object, Optional ByVal itemObjIsOK As Boolean = False) As VB6ListItem
        ' Keys, and any lookup on an unsorted list, use the base collection's stored order.
        If TypeOf indexOrKey Is String OrElse Not Me.ParentControl.Sorted Then
            Return MyBase.FindItem(indexOrKey, itemObjIsOK)
        End If

        Dim index As Integer = CInt(indexOrKey)
        ' An out-of-range number is passed to the base lookup with itemObjIsOK False, leaving its
        ' error handling to the base class.
        If index <= 0 OrElse index > Me.ParentControl.ListItems.Count Then
            Return MyBase.FindItem(index, False)
        End If

        ' Get the NET ListViewItem object using its index and then find the VB6 item object through the hashtable.
        Dim item As System.Windows.Forms.ListViewItem = Me.ParentControl.ListView.Items(index - BaseIndex)
        Return Me.FindVB6Item(item)
    End Function

    Public Shared Widening Operator CType(ByVal obj As VB6ListItems) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6ListItems)(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6ListItems
        Return VB6Variant.ConvertToType(Of VB6ListItems)(var)
    End Operator

    ''' <summary>
    ''' Rebuilds ItemList to match the list view's current order. Wrappers come from ItemTable, so
    ''' identities and keys survive, and .NET items without a wrapper are left out.
    ''' </summary>
    Friend Sub RebuildSortedItemTable()
        ' this is called when the first subitem of a listitem is renamed
        ' we reuse the existing VB6Item objects
        Dim availableItems As New List(Of VB6ListItem)
        For Each item As System.Windows.Forms.ListViewItem In Me.ParentControl.ListView.Items
            Dim vb6item As VB6ListItem = Nothing
            If Me.ItemTable.TryGetValue(item, vb6item) Then
                availableItems.Add(vb6item)
            End If
        Next

        ' empty the table
        Me.ItemList.Clear()
        Me.ItemList.AddRange(availableItems)
    End Sub

    ''' <summary>
    ''' Wraps every .NET item already in the list view and appends the wrappers to ItemList and
    ''' ItemTable in display order; both tables are appended to, not cleared.
    ''' </summary>
    Public Sub Resync()
        ' fill the table with NET and VB6 items
        Dim vb6Items(Me.ParentControl.NetObject.Items.Count - 1) As VB6ListItem
        Dim index As Integer = 0
        For Each netItem As ListViewItem In Me.ParentControl.NetObject.Items
            Dim vb6Item As New VB6ListItem(netItem, Me)
            ' Reassigning the text runs the Text setter, so a sorted list view reapplies its sort
            ' order for each wrapped item.
            vb6Item.Text = netItem.Text
            vb6Items(index) = vb6Item
            index += 1

            ItemTable.Add(netItem, vb6Item)
        Next

        ' rebuild the collection
        ItemList.AddRange(vb6Items)
    End Sub
#End Region

End Class

<VB6Object("MSComctlLib.ListSubItem", DefaultMember:="Text")> _
Public Class VB6ListSubItem
    Inherits VB6ControlItemBase(Of VB6ListSubItems, ListViewItem.ListViewSubItem)

#Region "Fields"
    ''' <summary>
    ''' Returned by Key; changed only through ChangeItemKey, so this field and the key table stay in
    ''' step.
    ''' </summary>
    Private _key As String = ""
#End Region

#Region "CTORs"
    Friend Sub New(ByVal item As System.Windows.Forms.ListViewItem.ListViewSubItem, ByVal collection As VB6ListSubItems)
        MyBase.New(item, collection)
    End Sub
#End Region

#Region "Properties"

    Public Property Bold() As Boolean
        Get
            Return Me.GetFont().Bold
        End Get
        Set(ByVal value As Boolean)
            ' Builds a new Font only when the state changes, keeping the other style bits of the
            ' subitem's current font.
            If value <> Bold Then
                Dim fnt As Font = Me.GetFont()
                If value Then
                    Me.Object.Font = New Font(fnt, fnt.Style Or FontStyle.Bold)
                Else
                    Me.Object.Font = New Font(fnt, fnt.Style And Not FontStyle.Bold)
                End If
            End If
        End Set
    End Property
    Public Property ForeColor() As System.Drawing.Color
        Get
            Return Me.Object.ForeColor
        End Get
        Set(ByVal value As System.Drawing.Color)
            Me.Object.ForeColor = value
        End Set
    End Property
    Public Overrides ReadOnly Property Index() As Int16
        Get
            ' The collection computes the position on each read; with a base index of 1, the first
            ' subitem after the item text reads as 1.
            Return Me.Collection.GetItemIndex(Me)
        End Get
    End Property
    Public Overrides Property Key() As String
        Get
            Return _key
        End Get
        Set(ByVal value As String)
            _key = Me.Collection.ChangeItemKey(Me, value)
        End Set
    End Property
    <Obsolete("A propriedade ReportIcon não é suportada e sempre retorna valor da propriedade Icon do objeto VB6ListItem parente. Atribuir um valor diferente, que não seja Nothing, dispara uma exceção."), _
     VB6Annotation(WarningID:=VB6WarningID.ListSubItem_ReportIcon)> _
    Public Property ReportIcon() As Object
        Get
            ' Reads through the owning VB6ListItem, so it always mirrors that item's Icon.
            Return Me.Collection.ParentControl.Icon
        End Get
        Set(ByVal value As Object)
            ' Nothing, or a value equal to the parent's Icon, is accepted silently; any other
            ' value reaches UnsupportedMember.
            If value IsNot Nothing AndAlso Not value.Equals(Collection.ParentControl.Icon) Then
                VB6Errors.UnsupportedMember(Me, "A propriedade ReportIcon não é suportada e sempre retorna valor da propriedade Icon do objeto VB6ListItem parente. Atribuir um valor diferente, que não seja Nothing, dispara uma exceção.")
            End If
        End Set
    End Property
    Public Property Tag() As Object
        Get
            Return Me.Object.Tag
        End Get
        Set(ByVal value As Object)
            Me.Object.Tag = value
        End Set
    End Property
    Public Property Text() As String
        Get
            Return Me.Object.Text
        End Get
        Set(ByVal value As String)
            Me.Object.Text = FixNullString(value)
            ' The subitem collection's parent is the VB6ListItem, and that item's collection's
            ' parent is the list view.
            Dim VB6ListviewObj As VB6ListView = Me.Collection.ParentControl.Collection.ParentControl
            ' if this subitem is sorting key..
            If VB6ListviewObj.Sorted AndAlso VB6ListviewObj.SortKey = Me.Index Then
                VB6ListviewObj.SetSortingOrder()
            End If
        End Set
    End Property
    <Obsolete("A propriedade ToolTipText não é suportada e sempre retorna uma string vazia. Atribuir um valor diferente dispara uma exceção."), _
     VB6Annotation(WarningID:=VB6WarningID.ListSubItem_ToolTipText)> _
    Public Property ToolTipText() As String
        Get
            Return ""
        End Get
        Set(ByVal value As String)
            ' Nothing or an empty string is accepted silently, matching the getter's empty result.
            If Not String.IsNullOrEmpty(value) Then
                VB6Errors.UnsupportedMember(Me, "A propriedade ToolTipText não é suportada e sempre retorna uma string vazia. Atribuir um valor diferente dispara uma exceção.")
            End If
        End Set
    End Property
#End Region

#Region "Methods"
    Private Function GetFont() As Font
        Return Me.Object.Font
    End Function

    Public Shared Widening Operator CType(ByVal obj As VB6ListSubItem) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6ListSubItem)(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6ListSubItem
        Return VB6Variant.ConvertToType(Of VB6ListSubItem)(var)
    End Operator
#End Region

End Class

<VB6Object("MSComctlLib.ListSubItems", DefaultMember:="Item")> _
Public Class VB6ListSubItems
    Inherits VB6ControlItemCollectionBase(Of VB6ListItem, VB6ListSubItem, _
                                                ListViewItem.ListViewSubItemCollection, ListViewItem.ListViewSubItem)

    ' ------------------------------------------------------- Constructor

    Friend Sub New(ByVal control As VB6ListItem)
        ' Sits over the .NET item's SubItems with a base index of 1; .NET SubItems(0) holds the
        ' item text, so VB6 index 1 and .NET position 1 line up.
        MyBase.New(control, control.Object.SubItems, 1)
    End Sub

#Region "Methods"
    Public Function Add(Optional ByVal index As Int32 = -1, Optional ByVal key As String = Nothing, _
                        Optional ByVal text As String = Nothing, Optional ByVal reportIcon As Object = Nothing, _
                        Optional ByVal tooltipText As String = Nothing) As VB6ListSubItem

        ' Validation runs before the .NET subitem is created, so a rejected index or key leaves
        ' SubItems unchanged.
        Me.OnAddItem(index, key)

        If reportIcon IsNot Nothing Then
            ' Any non-Nothing reportIcon goes to UnsupportedMember before a subitem is created.
            VB6Errors.UnsupportedMember(Me, "The ReportIcon property isn't supported")
        End If

        Dim item As New System.Windows.Forms.ListViewItem.ListViewSubItem()

        ' add the item to the collection
        If index = -1 Then
            Me.Collection.Add(item)
        Else
            ' No base-index subtraction is needed here, because .NET position 0 is taken by the
            ' item text: index 2 inserts at .NET position 2.
            Me.Collection.Insert(index, item)
        End If

        Dim vb6item As New VB6ListSubItem(item, Me)

        ' Text is set after the subitem joins the collection, because the Text setter reads Index
        ' and the list view through it.
        If text IsNot Nothing Then vb6item.Text = text
        If key IsNot Nothing Then vb6item.Key = key

        ' Registers the pair so later lookups by index, key or .NET subitem find this wrapper.
        Me.UpdateTables(index, item, vb6item)

        Return vb6item
    End Function

    Public Shared Widening Operator CType(ByVal obj As VB6ListSubItems) As VB6Variant
        Return VB6Variant.ConvertFromType(Of VB6ListSubItems)(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6ListSubItems
        Return VB6Variant.ConvertToType(Of VB6ListSubItems)(var)
    End Operator

#End Region

End Class
