'Begin MSComctlLib.ComboItem
<VB6Object("MSComctlLib.ComboItem", DefaultMember:="Text")> _
Public Class VB6ComboItem
  Inherits VB6ControlItemBase(Of VB6ComboItems, Object)

  ''' <summary>
  ''' Wraps the raw list entry and keeps the owning collection, which the Index, Key, Selected,
  ''' Image and SelImage members all reach through.
  ''' </summary>
  Friend Sub New(ByVal item As Object, ByVal collection As VB6ComboItems)
    MyBase.New(item, collection)
  End Sub

  ''' <summary>
  ''' Conversions to and from VB6Variant go through its generic helpers, so a combo item can be
  ''' passed where a variant is expected.
  ''' </summary>
  Public Shared Widening Operator CType(ByVal obj As VB6ComboItem) As VB6Variant
    Return VB6Variant.ConvertFromType(obj)
  End Operator
  Public Shared Widening Operator CType(ByVal [var] As VB6Variant) As VB6ComboItem
    Return VB6Variant.ConvertToType(Of VB6ComboItem)([var])
  End Operator
  Public Overrides Function ToString() As String
    Return Me.Text
  End Function

  Private _image As Object
  ''' <summary>
  ''' Image is validated against the parent control's ImageList before it is stored.
  ''' </summary>
  Public Property Image() As Object
    Get
      Return _image
    End Get
    Set(ByVal value As Object)
      VB6ImageList.CheckImageIndex(Collection.ParentControl.ImageList, value, True)
      _image = value
      ' If no selected image is set yet, it follows Image. Add then sets SelImage again, so a
      ' selImage of Nothing passed to Add overrides this copy.
      If SelImage Is Nothing Then
        SelImage = value
      End If
    End Set
  End Property

  Private _indentation As Integer
  Public Property Indentation() As Integer
    Get
      Return _indentation
    End Get
    Set(ByVal value As Integer)
      _indentation = value
    End Set
  End Property

  ''' <summary>
  ''' Index is looked up in the collection on every read, so it reflects later inserts and removals
  ''' rather than a stored number.
  ''' </summary>
  Public Overrides ReadOnly Property Index() As Short
    Get
      Return Collection.GetItemIndex(Me)
    End Get
  End Property
  Private _key As String = ""
  Public Overrides Property Key() As String
    Get
      Return _key
    End Get
    Set(ByVal value As String)
      ' The collection decides the stored key, and this field holds whatever ChangeItemKey
      ' returns.
      _key = Collection.ChangeItemKey(Me, value)
    End Set
  End Property
  Public Property Selected() As Boolean
    Get
      ' Selection is reference equality with the parent's SelectedItem, so at most one item reads
      ' True.
      Return Collection.ParentControl.SelectedItem Is Me
    End Get
    Set(ByVal value As Boolean)
      If value Then
        Collection.ParentControl.SelectedItem = Me
      ElseIf Collection.ParentControl.SelectedItem Is Me Then
        Collection.ParentControl.SelectedItem = Nothing
      End If
    End Set
  End Property
  Private _selImage As Object
  Public Property SelImage() As Object
    Get
      Return _selImage
    End Get
    Set(ByVal value As Object)
      ' SelImage gets the same ImageList check as Image, but setting it never changes Image.
      VB6ImageList.CheckImageIndex(Collection.ParentControl.ImageList, value, True)
      _selImage = value
    End Set
  End Property
  Private _tag As Object
  Public Property Tag() As Object
    Get
      Return _tag
    End Get
    Set(ByVal value As Object)
      _tag = value
    End Set
  End Property
  Private _text As String
  Public Property Text() As String
    Get
      Return _text
    End Get
    Set(ByVal value As String)
      _text = VB6Support.FixNullString0(value)
    End Set
  End Property
End Class
'End MSComctlLib.ComboItem

'Begin MSComctlLib.ComboItems
<VB6Object("MSComctlLib.ComboItems", DefaultMember:="Item")> _
Public Class VB6ComboItems
  Inherits VB6ControlItemCollectionBase(Of VB6ImageCombo, VB6ComboItem, Windows.Forms.ComboBox.ObjectCollection, Object)


  Friend Sub New(ByVal control As VB6ImageCombo)
    ' The final argument makes the collection 1-based, which Add relies on when it converts an
    ' index.
    MyBase.New(control, control.Items, 1)

  End Sub

  Public Function Add(Optional ByVal index As Integer = -1, Optional ByVal key As String = Nothing, Optional ByVal text As String = "", Optional ByVal image As Object = Nothing, Optional ByVal selImage As Object = Nothing, Optional ByVal indentation As Integer = -1) As VB6ComboItem
    OnAddItem(index, key)
    ' An indentation below zero means the parent control's Indentation is used.
    If indentation < 0 Then indentation = Me.ParentControl.Indentation
    Dim newItem As String = text
    ' The wrapper and its properties are filled in before the text reaches the ComboBox list, so
    ' the key and image checks run before the list changes.
    Dim wrappedNewItem As New VB6ComboItem(newItem, Me)
    wrappedNewItem.Text = text
    If key IsNot Nothing Then wrappedNewItem.Key = key
    wrappedNewItem.Image = image
    wrappedNewItem.SelImage = selImage
    wrappedNewItem.Indentation = indentation
    If index = -1 Then
      Collection.Add(newItem)
    Else
      ' With base 1, Add(index:=1) inserts at list position 0, ahead of every existing entry.
      Collection.Insert(index - BaseIndex, newItem)
    End If
    ' This records the link between the raw list entry and its wrapper.
    UpdateTables(index, newItem, wrappedNewItem)
    Me.ParentControl.FireChangeEvent()
    Return wrappedNewItem
  End Function
  Public Shared Widening Operator CType(ByVal obj As VB6ComboItems) As VB6Variant
    Return VB6Variant.ConvertFromType(obj)
  End Operator
  Public Shared Widening Operator CType(ByVal [var] As VB6Variant) As VB6ComboItems
    Return VB6Variant.ConvertToType(Of VB6ComboItems)([var])
  End Operator
  Public Overrides Sub Remove(ByVal indexOrKey As Object)
    MyBase.Remove(indexOrKey)
    ' The parent raises its change event only after the base removal has finished.
    ParentControl.FireChangeEvent()
  End Sub
End Class
'End MSComctlLib.ComboItems
