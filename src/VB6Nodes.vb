Imports System.ComponentModel
Imports System.Diagnostics.CodeAnalysis
''' <summary>
''' Emulates the VB6 MSComctlLib.Nodes Windows Common Control
''' </summary>
<SuppressMessage("Microsoft.Design", "CA1034")> _
<VB6Object("MSComctlLib.Nodes", DefaultMember:="Item")> _
Public Class VB6Nodes
    Inherits VB6ControlItemCollectionBase(Of VB6TreeView, VB6Node, TreeNodeCollection, TreeNode)

    Friend Sub New(ByVal control As VB6TreeView)
        ' Base index 1 gives VB6-style numbering, where the first item is 1.
        MyBase.New(control, control.Nodes_, 1)
    End Sub

    ''' <summary>
    ''' Adds and item to the collection
    ''' </summary>
    <SuppressMessage("Microsoft.Design", "CA1061:DoNotHideBaseClassMethods")> _
    Public Overloads Function Add(Optional ByVal relative As Object = Nothing, _
                                  Optional ByVal relationship As Int32 = 2, _
                                  Optional ByVal key As String = Nothing, _
                                  Optional ByVal text As String = Nothing, _
                                  Optional ByVal image As Object = 0, _
                                  Optional ByVal selectedImage As Object = 0) As VB6Node


        Me.OnAddItem(-1, key)
        ' see whether we need to associate an ImageList
        Me.ParentControl.ImageList = Me.ParentControl.ImageList
        ' update values for image and selectedImage
        image = VB6Utils.ConvertImageListIndex(image, True)
        selectedImage = VB6Utils.ConvertImageListIndex(selectedImage, True)

        ' create the node
        Dim newNode As New TreeNode(text)
        Dim col As TreeNodeCollection = Me.Collection
        Dim index As Int32 = -1
        Dim sorted As Boolean = Me.ParentControl.Sorted
        ' get node collection and starting index
        If (relative IsNot Nothing) AndAlso Not VB6VariantMethods.IsNull6(relative) Then
            Dim relativeTo As TreeNode = Me.FindItem(relative, True).Object
            If relationship = MSComctlLib.TreeRelationshipConstants.tvwChild Then
                col = relativeTo.Nodes
                sorted = Me.FindVB6Item(relativeTo).Sorted
            ElseIf relativeTo.Parent IsNot Nothing Then
                col = relativeTo.Parent.Nodes
                sorted = Me.FindVB6Item(relativeTo.Parent).Sorted
            End If
            Select Case relationship
                Case MSComctlLib.TreeRelationshipConstants.tvwFirst
                    index = 0
                Case MSComctlLib.TreeRelationshipConstants.tvwNext
                    ' For example, with the relative at position 2, tvwNext inserts at 3.
                    ' tvwPrevious inserts at 2 and pushes the relative to 3. Other relationships
                    ' keep -1, which appends the node.
                    index = relativeTo.Index + 1
                Case MSComctlLib.TreeRelationshipConstants.tvwPrevious
                    index = relativeTo.Index
            End Select
        ElseIf relationship = MSComctlLib.TreeRelationshipConstants.tvwFirst Then
            index = 0
        End If
        ' if in sorted order find the proper place
        If sorted Then
            ' Sorted order overrides the requested position. The node goes before the first
            ' sibling whose Text is greater, so equal texts land after the existing ones.
            index = -1
            For i As Int32 = 0 To col.Count - 1
                If col(i).Text > text Then
                    index = i
                    Exit For
                End If
            Next
        End If
        ' add the node to the nodes collection
        If index = -1 Then
            col.Add(newNode)
        Else
            col.Insert(index, newNode)
        End If

        ' create and init a VBTreeNode
        Dim vbtn As New VB6Node(newNode, Me)
        If key IsNot Nothing Then
            ' The key is assigned through the property so the collection records it.
            vbtn.Key = key
        End If
        If image IsNot Nothing Then
            vbtn.Image = image
        End If
        If selectedImage IsNot Nothing Then
            vbtn.SelectedImage = selectedImage
        End If
        ' update tables
        If index <> -1 Then index += Me.BaseIndex
        Me.UpdateTables(index, newNode, vbtn)

        ' expand the parent node if it is the first that has been added
        If col.Count = 1 AndAlso newNode.Parent IsNot Nothing Then
            If Me.FindVB6Item(newNode.Parent).Expanded Then
                newNode.Parent.Expand()
            End If
        End If
        ' return the just created node
        Return vbtn
    End Function

#Region " Operators "

    Public Overloads Shared Widening Operator CType(ByVal obj As VB6Nodes) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator
    ''' <summary>
    ''' Converts a <see cref="VB6Variant"/> object to a <see cref="VB6Nodes"/> object.
    ''' </summary>
    Public Overloads Shared Widening Operator CType(ByVal var As VB6Variant) As VB6Nodes
        Return VB6Variant.ConvertToType(Of VB6Nodes)(var)
    End Operator
#End Region

    ''' <summary>
    ''' Deletes a node
    ''' </summary>
    Public Overrides Sub Remove(ByVal indexOrKey As Object)
        Dim item As VB6Node = Me.FindItem(indexOrKey, False)
        Dim tn As TreeNode = item.Object
        ' remove all child nodes 
        For i As Int32 = tn.Nodes.Count - 1 To 0 Step -1
            Dim tempItem As VB6Node = Me.FindVB6Item(tn.Nodes(i))
            ' we cannot pass a Node, because keys and indexes may not be valid
            ' (remember: in base.Remove we remove items from collection)
            If Not String.IsNullOrEmpty(tempItem.Key) Then
                Me.Remove(tempItem.Key)
            Else
                Me.Remove(tempItem.Index)
            End If
        Next
        ' remove this node from the collection
        If Not String.IsNullOrEmpty(item.Key) Then
            MyBase.Remove(item.Key)
        Else
            MyBase.Remove(item.Index)
        End If
    End Sub

    ''' <summary>
    ''' The default property enables the nodes(indexOrKey) syntax. It is hidden from designers and
    ''' IntelliSense.
    ''' </summary>
    <Browsable(False), EditorBrowsable(EditorBrowsableState.Never)> _
    Default Public ReadOnly Property ControlDefault(ByVal indexOrKey As Object) As VB6Node
        Get
            Return Me.Item(indexOrKey)
        End Get
    End Property

End Class
