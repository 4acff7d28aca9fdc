''' <summary>
''' Holds the menu entries of one toolbar button, backed by the drop-down items of its
''' ToolStripDropDownButton and indexed from 1. Each add, remove or clear keeps the wrapper tables
''' in step with the items. It does the same for event registration on the owning toolbar, which it
''' reaches through the button's Buttons collection.
''' </summary>
<VB6Object("MSComctlLib.ButtonMenus", _
    DefaultMember:="Item")> _
Public Class VB6ButtonMenus
    Inherits VB6ControlItemCollectionBase(Of VB6Button, VB6ButtonMenu, ToolStripItemCollection, ToolStripMenuItem)

    Friend Sub New(ByVal control As VB6Button)

        MyBase.New(control, GetObjectDropDownItems(control.Object), 1)

    End Sub

    ''' <summary>
    ''' Wraps an item without inserting it into the drop-down items and records it at the end of the
    ''' tables (-1).
    ''' </summary>
    Friend Sub Add(ByVal item As ToolStripMenuItem)

        Dim b As New VB6ButtonMenu(item, Me)
        UpdateTables(-1, item, b)
        ParentControl.Collection.ParentControl.RegisterItemEvents(b, True)

    End Sub

    Public Function Add(Optional ByVal index As Integer = -1, Optional ByVal key As String = Nothing, Optional ByVal text As String = Nothing) As VB6ButtonMenu

        ' Adding to a button whose style is not tbrDropdown throws before anything changes.
        If ParentControl.Style <> MSComctlLib.ButtonStyleConstants.tbrDropdown Then Throw New ArgumentException("Parent element isn't a dropdown button")
        OnAddItem(index, key)

        Dim item As New ToolStripMenuItem
        If index = -1 Then
            Collection.Add(item)
        Else
            ' The 1-based index is shifted by BaseIndex, so index 2 inserts at position 1. An
            ' index of -1 appends instead.
            Collection.Insert(index - BaseIndex, item)
        End If

        Dim m As New VB6ButtonMenu(item, Me)
        If text IsNot Nothing Then m.Text = text
        If key IsNot Nothing Then m.Key = key

        UpdateTables(index, item, m)
        ParentControl.Collection.ParentControl.RegisterItemEvents(m, True)
        Return m
    End Function

    Public Overrides Sub Clear()
        ' Events are unregistered while ItemList still holds the wrappers, before the base class
        ' clears them.
        For Each m In ItemList
            ParentControl.Collection.ParentControl.RegisterItemEvents(m, False)
        Next
        MyBase.Clear()
    End Sub


    Private Shared Function GetObjectDropDownItems(ByVal obj As Object) As ToolStripItemCollection
        Dim e = TryCast(obj, ToolStripDropDownButton)
        ' Any object that is not a drop-down button gives Nothing.
        If e IsNot Nothing Then Return e.DropDownItems

        Return Nothing
    End Function

    Public Shared Widening Operator CType(ByVal obj As VB6ButtonMenus) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6ButtonMenus
        Return VB6Variant.ConvertToType(Of VB6ButtonMenus)(var)
    End Operator

    Public Overrides Sub Remove(indexOrKey As Object)
        ' The wrapper is looked up first so its events can be unregistered before the base class
        ' removes it.
        Dim b As VB6ButtonMenu = FindItem(indexOrKey, False)
        ParentControl.Collection.ParentControl.RegisterItemEvents(b, False)
        MyBase.Remove(indexOrKey)
    End Sub

End Class
