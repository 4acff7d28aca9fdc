' Provides a base for read-only wrappers around DAO collections, caching one wrapper per
' underlying item in a dictionary keyed by that item. Derived classes supply the raw collection,
' item lookup, count and wrapper factory. The base brings the cache into line with the raw
' collection whenever it is enumerated or an uncached item is requested. Friend Add lets the
' assembly seed the cache directly.
Imports System.Collections
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Linq
Imports System.Runtime.InteropServices

<DebuggerDisplay("Count={Count}")> _
<DefaultProperty("Item")> _
Public MustInherit Class DAOCollection(Of T)
    Implements IEnumerable(Of T)

    ''' <summary>
    ''' Maps each raw collection member to its wrapper, so repeated access returns the same wrapper
    ''' instance until that member disappears from the raw collection.
    ''' </summary>
    Private ReadOnly _dic As New Dictionary(Of Object, T)

    Protected Sub New()
    End Sub

    ''' <summary>
    ''' A duplicate key makes Dictionary.Add throw ArgumentException, and the wrapper just built is
    ''' discarded.
    ''' </summary>
    Friend Function Add(ByVal obj As Object) As T
        Dim newObj As T = Me.NewObject(obj)
        _dic.Add(obj, newObj)
        Return newObj
    End Function

    Friend Sub Add(ByVal key As Object, ByVal obj As T)
        _dic.Add(key, obj)
    End Sub

    Protected MustOverride Function GetCollection() As System.Collections.IEnumerable

    Protected MustOverride Function GetItem(ByVal indexOrName As Object) As Object

    Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
        Me.RefreshDictionary()
        Return _dic.Values.GetEnumerator
    End Function

    Private Function GetIEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return Me.GetEnumerator
    End Function

    ''' <summary>
    ''' Example: cached {A,B,C} with current {B,C,D}. A is dropped, leaving two entries against
    ''' three current items, so D is wrapped and added.
    ''' </summary>
    Protected Sub RefreshDictionary()
        If Me.Count = 0 Then
            _dic.Clear()
            Return
        End If

        If _dic.Count = 0 Then
            For Each obj As Object In Me.GetCollection
                _dic.Add(obj, Me.NewObject(obj))
            Next
        Else
            'Remove objects destroyed.
            Dim visualCol() As Object = Me.GetCollection.Cast(Of Object).ToArray
            Dim destroyedCol() As Object = _dic.Keys.Except(visualCol).ToArray
            For Each obj As Object In destroyedCol
                _dic.Remove(obj)
            Next

            'Create objects not created yet.
            If visualCol.Length <> _dic.Count Then
                ' After the removal pass every cached key is in the current list, so equal counts
                ' mean nothing is new and this step is skipped.
                Dim newCol As IEnumerable(Of Object) = visualCol.Except(_dic.Keys)
                For Each obj As Object In newCol
                    _dic.Add(obj, Me.NewObject(obj))
                Next
            End If
        End If
    End Sub

    Public MustOverride ReadOnly Property Count() As Short

    Public MustOverride Sub Refresh()

    Protected MustOverride Function NewObject(ByVal obj As Object) As T

    <DispId(0)> _
    Default Public ReadOnly Property Item(ByVal indexOrName As Object) As T
        Get
            Dim objID As Object = Me.GetItem(indexOrName)
            Dim obj As T
            ' A miss may only mean the item arrived after the last refresh, so the cache is
            ' rebuilt before giving up.
            If Not _dic.TryGetValue(objID, obj) Then
                Me.RefreshDictionary()
                ' If the refreshed cache still lacks the object, Dictionary.Item throws
                ' KeyNotFoundException.
                obj = _dic.Item(objID)
            End If

            Return obj
        End Get
    End Property
End Class
