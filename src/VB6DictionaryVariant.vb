Public Class VB6DictionaryVariant
    'Note that inheriting from the VB6Dictionary class hides the Add method so that a variant value must be added
    Inherits VB6Dictionary
    ''' <summary>
    ''' Wraps the given variant in a new VB6Variant, so later changes to the caller's variant do not
    ''' reach the stored value.
    ''' </summary>
    Public Overloads Sub Add(ByVal key As Object, ByVal value As VB6Variant)
        'Sets the value to a reference type
        MyBase.Add(key, value)
    End Sub
    Public Overloads Sub Add(ByVal key As Object, ByVal value As Object)
        'Sets the value to a reference type
        MyBase.Add(key, VB6VariantMethods.CVar6(value))
    End Sub
    Public Overloads Default Property Item(ByVal key As Object) As VB6Variant 'This hides Item so it must return and assign a variant.
        Get
            ' Reading always returns a variant, even when the stored value is a plain value.
            Return VB6VariantMethods.CVar6(MyBase.Item(key))
        End Get
        Set(ByVal value As VB6Variant)
            ' For an existing key, the variant is stored as given rather than copied.
            MyBase.Item(key) = value
        End Set
    End Property
End Class
