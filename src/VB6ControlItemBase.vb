''' <summary>
''' Represents a control item inside a control collection
''' </summary>
''' <typeparam name="VB6Collection">The type of VB6 collection that holds this item</typeparam>
''' <typeparam name="NETObject">The type of object that this control item holds</typeparam>
Public MustInherit Class VB6ControlItemBase(Of VB6Collection, NETObject)
    Inherits VB6ControlItemBase

    ''' <summary>
    ''' Initializes a new instance of the class
    ''' </summary>
    ''' <param name="wrappedObject">The object that this item will wrap</param>
    ''' <param name="ownerCollection">The collection that will hold this item</param>
    Protected Sub New(ByVal wrappedObject As NETObject, ByVal ownerCollection As VB6Collection)
        ' These fields are Friend and untyped. The typed properties below cast them back, so
        ' assigning another type through the base class makes those casts throw
        ' InvalidCastException.
        MyBase.Object = wrappedObject
        MyBase.Collection = ownerCollection
    End Sub

    ''' <summary>
    ''' Gets the collection that holds this item
    ''' </summary>
    ReadOnly Property Collection As VB6Collection
        Get
            ' The cast is a typed view over the base field; no copy is made.
            Return CType(MyBase.Collection, VB6Collection)
        End Get
    End Property

    ''' <summary>
    ''' Gets the object that this item wraps
    ''' </summary>
    ReadOnly Property [Object] As NETObject
        Get
            Return CType(MyBase.Object, NETObject)
        End Get
    End Property

End Class

''' <summary>
''' Represents an item in a control collection
''' </summary>
Public MustInherit Class VB6ControlItemBase

    ''' <summary>
    ''' The collection of the item
    ''' </summary>
    Friend Collection As Object

    ''' <summary>
    ''' The contained object
    ''' </summary>
    Friend [Object] As Object

    ''' <summary>
    ''' Gets the index of the item in the collection
    ''' </summary>
    ''' <returns>The index of the item in the collection</returns>
    MustOverride ReadOnly Property Index As Short

    ''' <summary>
    ''' Gets or sets the key of the item in the collection
    ''' </summary>
    ''' <returns>The name of the item in the collection</returns>
    MustOverride Property Key As String

End Class
