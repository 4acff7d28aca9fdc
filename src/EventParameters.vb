' Holds named event values in a one-based list that can be read by position or by name, in the
' style of VB6 event parameter collections. Each parameter pairs a fixed name with a replaceable
' value. The collection is filled only through the Friend Add, so outside code can read and
' enumerate it but not add to it. The Object indexer sends strings to the name lookup and other
' values to the position lookup.
Imports System.Collections.Generic
Imports System.Collections
Imports System.Runtime.InteropServices
Imports System


''' <summary>
''' Provides support for the event parameters compatible with VB6.
''' </summary>
<VB6Object("VBRUN.EventParameter", DefaultMember:="Value")> _
Public Class VB6EventParameter

    Private _Value As Object
    Private ReadOnly _name As String


    Friend Sub New(name As String, value As Object)
        _name = name
        Me.Value = value
    End Sub

    Public ReadOnly Property Name() As String
        Get
            Return _name
        End Get
    End Property

    Public Property Value() As Object
        Get
            Return _Value
        End Get
        Set(ByVal value As Object)
            _Value = value
        End Set
    End Property

End Class

''' <summary>
''' Supports the VB6 collection of EventParameter objects
''' </summary>
<VB6Object("VBRUN.EventParameters", DefaultMember:="Item")> _
Public Class VB6EventParameters
    Implements System.Collections.IEnumerable

    Private ReadOnly _items As List(Of VB6EventParameter)

    Friend Sub New()
        _items = New List(Of VB6EventParameter)
    End Sub

    Friend Sub Add(evPar As VB6EventParameter)
        _items.Add(evPar)
    End Sub

    Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
        Return _items.GetEnumerator()
    End Function

    Public ReadOnly Property Count() As Integer
        Get
            Return _items.Count
        End Get
    End Property

    ''' <summary>
    ''' Non-string indexes go through CInt, so 2.6 becomes 3.
    ''' </summary>
    Default Public ReadOnly Property Item(index As Object) As VB6EventParameter
        Get
            If TypeOf index Is String Then
                Return Me(CStr(index))
            Else
                Return Me(CInt(index))
            End If
        End Get
    End Property


    Default Public ReadOnly Property Item(index As Integer) As VB6EventParameter
        Get
            ' Positions are one-based: index 1 reads _items(0), while 0 or Count+1 makes the List
            ' throw.
            Return _items(index - 1)
        End Get
    End Property

    Default Public ReadOnly Property Item(name As String) As VB6EventParameter
        Get
            ' Returns the first match, so a duplicate name hides later entries.
            For Each evPar In _items
                If evPar.Name = name Then
                    Return evPar
                End If
            Next

            ' Return Nothing is reached only if this call returns.
            VB6Errors.SubscriptOutOfRange(Nothing)
            Return Nothing
        End Get
    End Property
End Class
