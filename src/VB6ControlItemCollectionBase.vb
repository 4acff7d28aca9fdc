''' <summary>
''' Base class for VB6 collections of items in controls including:
''' Columns, Buttons, Images, Nodes, Parts, Panels, Tabs, ListItems, etc...
'''
''' Where possible, emulates the behavior of the original VB6 collection
''' </summary>
''' <remarks></remarks>
<VB6Object("*anyname*")> _
Public Class VB6ControlItemCollectionBase(Of VB6Control, VB6Item As VB6ControlItemBase, NETCollection As ICollection, NETItem)
    Implements collections.IEnumerable, collections.Generic.IEnumerable(Of VB6Item)

    ' Native .NET collection
    Public ReadOnly Collection As NETCollection

    Public ReadOnly ParentControl As VB6Control

    '' Where we store the wrappers
    Protected ReadOnly ItemDict As New Generic.Dictionary(Of String, VB6Item)

    Protected ReadOnly ItemList As New Generic.List(Of VB6Item)

    '' Where we store the live items we have dispensed
    Protected ReadOnly ItemTable As New Generic.Dictionary(Of NETItem, VB6Item)

    Protected BaseIndex As Integer

    ''' <summary>
    ''' VB6 item collections count from 1 unless told otherwise.
    ''' </summary>
    Protected Sub New(ByVal parentControl As VB6Control, ByVal collection As NETCollection,
                      Optional ByVal baseIndex As Integer = 1)
        Me.ParentControl = parentControl
        Me.Collection = collection
        Me.BaseIndex = baseIndex
    End Sub

    Friend Function ChangeItemKey(ByVal item As VB6Item, ByVal newKey As String) As String

        newKey = FixNullString0(newKey)

        Dim key As String = item.Key

        If key <> newKey Then
            If newKey.Length > 0 AndAlso ItemDict.ContainsKey(newKey) Then Err.Raise(35602, , "Key is not unique in the collection")

            If ItemDict.ContainsKey(key) Then
                ItemDict.Remove(key)
            End If

            ' A zero-length key leaves the item reachable only by position.
            If newKey.Length > 0 Then
                ItemDict.Add(newKey, item)
            End If
        End If

        Return newKey
    End Function

    ' NOTE: the implementation of some methods may have to be overridden in derived classes

    Public Overridable Sub Clear()
        ' If the collection is part of a controls, it is not deleted (eg. MSComctlLib.Nodes)
        If Collection IsNot Nothing Then
            ' It is called by name because ICollection itself has no Clear.
            InvokeMethod(Collection, "Clear")
        End If

        ItemList.Clear()
        ItemTable.Clear()
        ItemDict.Clear()
    End Sub

    Friend Overridable Function FindItem(ByVal indexOrKey As Object, Optional ByVal itemObjIsOK As Boolean = False) As VB6Item
        ' Anything but an item object is reduced by GetDefaultMember6 before its type is tested.
        If Not TypeOf indexOrKey Is VB6Item Then indexOrKey = GetDefaultMember6(indexOrKey)

        If TypeOf indexOrKey Is VB6Item AndAlso itemObjIsOK Then
            Return DirectCast(indexOrKey, VB6Item)
        ElseIf TypeOf indexOrKey Is String Then
            Dim item As VB6Item, key = CStr(indexOrKey)
            If Not ItemDict.TryGetValue(key, item) Then Err.Raise(35601, , "Element not found")
            Return item
        ElseIf IsNumeric(indexOrKey) Then
            Dim index = CInt(indexOrKey)
            ' With BaseIndex 1 and three items, indexes 1 to 3 are valid and map to list slots 0
            ' to 2.
            If index < BaseIndex OrElse index - BaseIndex >= ItemList.Count Then Err.Raise(35600, , "Index out of bounds")
            Return ItemList(index - BaseIndex)
        Else
            Err.Raise(35603, , "Invalid key")
            Return Nothing
        End If
    End Function

    Friend Overridable Function FindVB6Item(ByVal netItem As NETItem) As VB6Item
        Dim vb6Item As VB6Item = Nothing

        ' A null or unknown native item yields Nothing rather than an error.
        If netItem IsNot Nothing Then
            ItemTable.TryGetValue(netItem, vb6Item)
        End If

        Return vb6Item
    End Function

    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return ItemList.GetEnumerator()
    End Function

    Public Function GetEnumerator1() As IEnumerator(Of VB6Item) Implements IEnumerable(Of VB6Item).GetEnumerator
        Return ItemList.GetEnumerator()
    End Function

    ''' <summary>
    ''' Returns the position counted from BaseIndex, or -1 when absent. CShort throws past
    ''' Short.MaxValue.
    ''' </summary>
    Public Function GetItemIndex(ByVal item As VB6Item) As Short
        Dim index = ItemList.IndexOf(item)

        If index >= 0 Then index += BaseIndex

        Return CShort(index)
    End Function

    Protected Overridable Sub OnAddItem(Optional ByVal index As Integer = -1, Optional ByVal key As String = Nothing)
        If key IsNot Nothing Then
            If ItemDict.ContainsKey(key) Then Err.Raise(35602, , "Key is not unique in the collection") : Exit Sub

            Dim dummy As Integer
            ' Numeric keys are rejected so a key can never be mistaken for a position.
            If Integer.TryParse(key, dummy) Then Err.Raise(35603, , "Invalid Key") : Exit Sub
        End If

        If index <> -1 Then
            ' An index equal to BaseIndex + Count is allowed and means append. The index is
            ' range-checked whether or not a key is given.
            If index < BaseIndex OrElse Collection IsNot Nothing AndAlso index > BaseIndex + Collection.Count Then Err.Raise(35600, , "Index out of bounds")
        End If
    End Sub

    Public Overridable Sub Remove(ByVal indexOrKey As Object)
        Dim item = FindItem(indexOrKey)
        Dim netItem = DirectCast(item.[Object], NETItem)

        ' If the collection is part of a controls, it is not deleted (eg. MSComctlLib.Nodes)
        If Collection IsNot Nothing Then
            InvokeMethod(Collection, "Remove", netItem)
        End If

        ' Assumes item.Index counts from BaseIndex, like the positions in ItemList.
        ItemList.RemoveAt(item.Index - BaseIndex)
        If item.Key IsNot Nothing AndAlso ItemDict.ContainsKey(item.Key) Then ItemDict.Remove(item.Key)

        If ItemTable.ContainsKey(netItem) Then ItemTable.Remove(netItem)
    End Sub

    Friend Sub UpdateTables(ByVal index As Integer, ByVal item As NETItem, ByVal vb6item As VB6Item)
        ' -1 appends. Any other index counts from BaseIndex.
        If index = -1 Then
            ItemList.Add(vb6item)
        Else
            ItemList.Insert(index - BaseIndex, vb6item)
        End If

        ' The first wrapper stored for a native item is kept.
        If Not ItemTable.ContainsKey(item) Then
            ItemTable.Add(item, vb6item)
        End If
    End Sub

    Public ReadOnly Property Count As Integer
        Get
            Return ItemList.Count
        End Get
    End Property

    Default Public ReadOnly Property Item(ByVal index As Object) As VB6Item
        Get
            Return FindItem(index)
        End Get
    End Property
End Class
