' Wraps one WinForms TreeNode (Me.Object) together with the VB6Nodes collection that owns it
' (Me.Collection) and exposes VB6 Node properties on top of them. Navigation properties such as
' Child, Parent, Next and Root take the related TreeNode and map it back to its wrapper through
' Collection.FindVB6Item, so each TreeNode is expected to be registered there. State the TreeNode
' cannot hold the VB6 way lives in private fields: the key, the sort flag, the expansion flag and
' the original image arguments. Key changes go through the collection, and VB6Nodes.Add reads
' Sorted and Expanded when it places a new child.
Imports System.Diagnostics.CodeAnalysis
Imports System.Drawing.Text
Imports System.Windows.Forms.VisualStyles
''' <summary>
''' Emulates the VB6 MSComctlLib.Node Windows Common Control
''' </summary>
<VB6Object("MSComctlLib.Node", DefaultMember:="Text")> _
<SuppressMessage("Microsoft.Design", "CA1034")> _
Public Class VB6Node
    Inherits VB6ControlItemBase(Of VB6Nodes, TreeNode)

    ' the Expanded property is tricky because it cannot be relied just
    ' upon the TreeNode.IsExpanded property.
    ' In the original control, if all the child nodes of a parent
    ' node are deleted, then the node Expanded property is set just
    ' to False (and it cannot be set to True, unless some children 
    ' are added to the node).
    Private _expanded As Boolean, _key As String = "", _sorted As Boolean
    ''' <summary>
    ''' These fields keep the image arguments exactly as the caller gave them, either a string key
    ''' or a 1-based number, while the TreeNode receives the converted 0-based index or key.
    ''' </summary>
    Private _image, _expandedImage, _selectedImage As Object

    ''' <summary>
    ''' The base class keeps the node and the collection and exposes them as Me.Object and
    ''' Me.Collection, which every member below relies on.
    ''' </summary>
    Friend Sub New(ByVal node As TreeNode, ByVal collection As VB6Nodes)
        MyBase.New(node, collection)
    End Sub

    ''' <summary>
    ''' Not supported in the TreeView control. Always throws an exception
    ''' </summary>
    <Obsolete("O método CreateDrawImage não é suportado e uma chamada a ele dispara uma exceção."), VB6Annotation(WarningID:=VB6WarningID.TreeView_CreateDragImage)> _
    Public Function CreateDragImage() As System.Drawing.Image
        VB6Errors.UnsupportedMember("O método CreateDrawImage não é suportado e uma chamada a ele dispara uma exceção.")
        Return Nothing
    End Function

    ''' <summary>
    ''' Ensures that the node is visible, and scrolls the parent TreeView if needed
    ''' </summary>
    Public Overloads Sub EnsureVisible()
        Me.Object.EnsureVisible()
    End Sub

    ''' <summary>
    ''' Returns the font used to draw the node
    ''' </summary>
    Private Function GetFont() As Font
        ' NodeFont is Nothing while the node inherits the TreeView's font. Falling back to that
        ' font gives Bold a real Font to read and copy.
        Dim f As Font = Me.Object.NodeFont
        If f Is Nothing Then
            Return Me.Object.TreeView.Font
        Else
            Return f
        End If
    End Function

#Region " Operators "

    Public Overloads Shared Widening Operator CType(ByVal obj As VB6Node) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator
    ''' <summary>
    ''' Converts a <see cref="VB6Variant"/> object to a <see cref="VB6Node"/> object.
    ''' </summary>
    Public Overloads Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Node
        Return VB6Variant.ConvertToType(Of VB6Node)(var)
    End Operator
#End Region

    ''' <summary>
    ''' Sorts the children of a given node
    ''' </summary>
    Private Sub SortNodes(ByVal parentNode As TreeNode)
        ' Only the direct children are reordered; deeper levels keep their order.
        Dim nodes As TreeNodeCollection = parentNode.Nodes
        If nodes Is Nothing OrElse nodes.Count = 0 Then Return
        ' copy all nodes to a temp array
        Dim tempNodes(0 To nodes.Count - 1) As TreeNode
        Dim keys(0 To nodes.Count - 1) As String
        ' Walking from the last index down keeps the remaining indexes valid while each child is
        ' removed from the collection.
        For i As Integer = nodes.Count - 1 To 0 Step -1
            tempNodes(i) = nodes(i)
            keys(i) = nodes(i).Text
            nodes(i).Remove()
        Next
        ' sort the arrays
        System.Array.Sort(keys, tempNodes)
        ' add them again
        For i As Integer = 0 To tempNodes.Length - 1
            parentNode.Nodes.Add(tempNodes(i))
        Next
    End Sub

#Region " Public properties "

    Public Property BackColor() As Color
        Get
            Return Me.Object.BackColor
        End Get
        Set(ByVal value As Color)
            Me.Object.BackColor = value
        End Set
    End Property
    Public Property Bold() As Boolean
        Get
            Return Me.GetFont.Bold
        End Get
        Set(ByVal value As Boolean)
            ' Returning early when the style already matches avoids allocating a new Font and
            ' redrawing the tree.
            If value = Me.Bold Then Return
            ' retrieve the current font
            Dim f As Font = Me.GetFont
            ' create a new font with new style and set the control's NodeFont property
            ' (also setting style is significantly slower (-40%)
            If value Then
                ' Combining with the current Style keeps the other attributes; for example, an
                ' Italic font becomes Italic and Bold.
                Me.Object.NodeFont = New Font(f, f.Style Or FontStyle.Bold)
            Else
                Me.Object.NodeFont = New Font(f, f.Style And Not FontStyle.Bold)
            End If
            ' we need to redraw the treeview because NodesFont doesn't affect size
            APIWrappers.RedrawControl(Me.Object.TreeView, True)
        End Set
    End Property
    Public Property Checked() As Boolean
        Get
            Return Me.Object.Checked
        End Get
        Set(ByVal value As Boolean)
            Try
                ' The parent control's check event is suppressed so that a change made from code
                ' does not raise it. Finally restores the flag even if the assignment throws.
                Me.Collection.ParentControl.DisableNodeCheckEvent = True
                Me.Object.Checked = value
            Finally
                Me.Collection.ParentControl.DisableNodeCheckEvent = False
            End Try
        End Set
    End Property
    Public ReadOnly Property Child() As VB6Node
        Get
            Return Me.Collection.FindVB6Item(Me.Object.FirstNode)
        End Get
    End Property
    Public ReadOnly Property Children() As Int32
        Get
            ' Passing False counts only direct children, not grandchildren.
            Return Me.Object.GetNodeCount(False)
        End Get
    End Property
    Public Property Expanded() As Boolean
        Get
            ' A node without children keeps the stored flag; VB6Nodes.Add applies the expansion
            ' once the first child arrives.
            Return If(Me.Object.Nodes.Count > 0, Me.Object.IsExpanded, _expanded)
        End Get
        Set(ByVal value As Boolean)
            ' The flag is stored before Expand or Collapse because on a childless node those calls
            ' leave no visible state. The stored value is what Add later uses to expand the parent
            ' when its first child arrives.
            _expanded = value
            If value Then
                Me.Object.Expand()
            Else
                Me.Object.Collapse()
            End If
        End Set
    End Property
    Public Property ExpandedImage() As Object
        Get
            Return _expandedImage
        End Get
        Set(ByVal value As Object)
            ' The image argument is validated against the tree's ImageList before it is stored.
            VB6ImageList.CheckImageIndex(Me.Collection.ParentControl.ImageList, value, True)
            _expandedImage = value
        End Set
    End Property
    Public ReadOnly Property FirstSibling() As VB6Node
        Get
            If Me.Parent IsNot Nothing Then
                Return Me.Collection.FindVB6Item(Me.Parent.Object.FirstNode)
            Else
                ' Top-level nodes have no Parent, so the first sibling is found by walking
                ' PrevNode back to the start of the root level.
                Dim tn As TreeNode = Me.Object
                While tn.PrevNode IsNot Nothing
                    tn = tn.PrevNode
                End While
                Return Me.Collection.FindVB6Item(tn)
            End If
        End Get
    End Property
    Public Property ForeColor() As Color
        Get
            Return Me.Object.ForeColor
        End Get
        Set(ByVal value As Color)
            Me.Object.ForeColor = value
        End Set
    End Property
    Public ReadOnly Property FullPath() As String
        Get
            Return Me.Object.FullPath
        End Get
    End Property
    Public Property Image() As Object
        Get
            Return _image
        End Get
        Set(ByVal value As Object)
            VB6ImageList.CheckImageIndex(Me.Collection.ParentControl.ImageList, value, True)
            _image = value
            ' Strings and Nothing are treated as ImageList keys; anything else is treated as a
            ' 1-based VB6 index.
            If value Is Nothing OrElse TypeOf value Is String Then
                Me.Object.ImageKey = value
                ' by design
                If _selectedImage Is Nothing Then
                    ' While no SelectedImage has been set explicitly, the selected image follows
                    ' the normal image, so the icon does not change when the node is selected.
                    Me.Object.SelectedImageKey = Me.Object.ImageKey
                End If
            Else
                ' VB6 image indexes start at 1 and TreeNode indexes start at 0, so an Image of 3
                ' becomes ImageIndex 2.
                Me.Object.ImageIndex = CType(value, Int32) - 1
                ' by design
                If _selectedImage Is Nothing Then
                    Me.Object.SelectedImageIndex = Me.Object.ImageIndex
                End If
            End If
        End Set
    End Property
    Public Overrides ReadOnly Property Index() As Int16
        Get
            Return Me.Collection.GetItemIndex(Me)
        End Get
    End Property
    Public Overrides Property Key() As String
        Get
            Return _key
        End Get
        Set(ByVal value As String)
            ' The collection updates its key lookup and returns the key to keep, so the field and
            ' the collection stay in sync.
            _key = Me.Collection.ChangeItemKey(Me, value)
        End Set
    End Property
    Public ReadOnly Property LastSibling() As VB6Node
        Get
            If Me.Parent IsNot Nothing Then
                Return Me.Collection.FindVB6Item(Me.Parent.Object.LastNode)
            Else
                Dim tn As TreeNode = Me.Object
                While tn.NextNode IsNot Nothing
                    tn = tn.NextNode
                End While
                Return Me.Collection.FindVB6Item(tn)
            End If
        End Get
    End Property
    Public ReadOnly Property [Next]() As VB6Node
        Get
            Return Me.Collection.FindVB6Item(Me.Object.NextNode)
        End Get
    End Property
    Public Property Parent() As VB6Node
        Get
            Return Me.Collection.FindVB6Item(Me.Object.Parent)
        End Get
        Set(ByVal value As VB6Node)
            If value Is Nothing Then
                ' A Nothing parent raises error 35610 instead of detaching the node to the root
                ' level.
                Err.Raise(35610, , "Invalid object")
            ElseIf value Is Me.Parent Then
                ' no need to do anything
                Return
            End If
            Me.Object.Remove()
            ' The node is detached first and then appended as the last child of the new parent,
            ' carrying its whole subtree with it.
            value.Object.Nodes.Add(Me.Object)
        End Set
    End Property
    Public ReadOnly Property Previous() As VB6Node
        Get
            Return Me.Collection.FindVB6Item(Me.Object.PrevNode)
        End Get
    End Property
    Public ReadOnly Property Root() As VB6Node
        Get
            Dim top As TreeNode = Me.Object
            ' The loop climbs Parent links until it reaches the top-level ancestor.
            Do While top.Parent IsNot Nothing : top = top.Parent : Loop
            Return Me.Collection.FindVB6Item(top)
        End Get
    End Property
    Public Property Selected() As Boolean
        Get
            Return Me.Object.TreeView.SelectedNode Is Me.Object
        End Get
        Set(ByVal value As Boolean)
            If value Then
                Me.Object.TreeView.SelectedNode = Me.Object
            ElseIf Me.Selected Then
                Me.Object.TreeView.SelectedNode = Nothing
            End If
        End Set
    End Property
    Public Property SelectedImage() As Object
        Get
            Return _selectedImage
        End Get
        Set(ByVal value As Object)
            VB6ImageList.CheckImageIndex(Me.Collection.ParentControl.ImageList, value, True)
            _selectedImage = value
            If TypeOf value Is String Then
                Me.Object.SelectedImageKey = value
            Else
                ' Numeric selected images are also converted from 1-based to 0-based, for example
                ' 1 becomes 0.
                Me.Object.SelectedImageIndex = CType(value, Int32) - 1
            End If
        End Set
    End Property
    Public Property Sorted() As Boolean
        Get
            Return _sorted
        End Get
        Set(ByVal value As Boolean)
            ' no need to do nothing if value doesn't change
            If _sorted <> value Then
                _sorted = value
                If value Then
                    ' Children are sorted once, when the flag turns on. Turning it off keeps the
                    ' current order, and later children are positioned by VB6Nodes.Add according
                    ' to this flag.
                    SortNodes(Me.Object)
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Shadows the base Tag so the value is stored on the TreeNode itself.
    ''' </summary>
    Public Shadows Property Tag() As Object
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
            ' The value passes through FixNullString before it reaches the TreeNode, whose Text
            ' feeds sorting and FullPath.
            Me.Object.Text = Functions.FixNullString(value)
        End Set
    End Property
    Public ReadOnly Property Visible() As Boolean
        Get
            ' IsVisible is True only when the node is at least partly inside the TreeView's
            ' visible area, so a node that has scrolled out of view reports False.
            Return Me.Object.IsVisible
        End Get
    End Property
#End Region


End Class
