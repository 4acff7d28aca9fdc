Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary

<VB6Object("VBRUN.PropertyBag")> _
Public Class VB6PropertyBag

    ''' <summary>
    ''' Holds only values that differ from their write-time default, since WriteProperty removes an
    ''' entry instead of storing its default; setting Contents swaps in a whole new dictionary.
    ''' </summary>
    Public Properties As New StringDictionary(Of Object)

    Public Shared Widening Operator CType(ByVal obj As VB6PropertyBag) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6PropertyBag
        Return VB6Variant.ConvertToType(Of VB6PropertyBag)(var)
    End Operator

    ''' <summary>
    ''' An absent name returns defaultValue, but a name stored as Nothing returns Nothing because
    ''' TryGetValue still finds it.
    ''' </summary>
    Public Function ReadProperty(ByVal name As String, Optional ByVal defaultValue As Object = Nothing) As Object
        Dim oval As Object = Nothing
        If Properties.TryGetValue(name, oval) Then
            Return oval
        Else
            Return defaultValue
        End If
    End Function

    Public Sub WriteProperty(ByVal name As String, ByVal value As Object, Optional ByVal defaultValue As Object = Nothing)
        ' Removing on a match lets ReadProperty with the same default give it back:
        ' WriteProperty("Width", 100, 100) removes Width, and ReadProperty("Width", 100) returns
        ' 100. Boxed Equals also compares types, so an Integer 1 against a Long 1 default is
        ' stored.
        If (value Is Nothing AndAlso defaultValue Is Nothing) OrElse (value IsNot Nothing AndAlso value.Equals(defaultValue)) Then
            If Properties.ContainsKey(name) Then
                Properties.Remove(name)
            End If
        Else
            Properties(name) = value
        End If
    End Sub

    Public Property Contents As Object
        Get
            Dim ms As New MemoryStream()
            Dim fmt As New BinaryFormatter()
            ' Each read serializes the whole dictionary into a new byte array, the form the setter
            ' takes back.
            fmt.Serialize(ms, Properties)
            Return ms.ToArray()
        End Get
        Set(ByVal value As Object)
            Dim bytes As Byte() = TryCast(value, Byte())
            If bytes Is Nothing Then
                VB6Errors.TypeMismatch(Nothing)
            End If
            Dim ms As New MemoryStream(bytes)
            Dim fmt As New BinaryFormatter() With {.Binder = New ContentsBinder()}
            ' The result replaces Properties outright, so entries absent from the bytes are gone
            ' afterwards.
            Properties = CType(fmt.Deserialize(ms), StringDictionary(Of Object))
        End Set
    End Property

    ''' <summary>
    ''' Lets Contents build only what a property bag holds: its dictionary and the values a program
    ''' writes (numbers, text, dates, enums and arrays of them, fonts, colours and pictures). Any
    ''' other type in the bytes is refused before it is made.
    ''' </summary>
    Private Class ContentsBinder
        Inherits SerializationBinder

        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            ' An assembly-qualified name that cannot be loaded gives Nothing and is refused like a
            ' disallowed type.
            Dim t As Type = Type.GetType(typeName & ", " & assemblyName)
            If t Is Nothing OrElse Not IsAllowed(t) Then
                Throw New SerializationException("A property bag does not hold " & typeName)
            End If
            Return t
        End Function

        Private Shared Function IsAllowed(ByVal t As Type) As Boolean
            ' Arrays are judged by element type recursively, and generics need an allowed
            ' definition plus allowed arguments, so Dictionary(Of String, Object) passes and
            ' List(Of Integer) does not.
            If t.IsArray Then Return IsAllowed(t.GetElementType())
            If t.IsGenericType Then
                Dim def As Type = t.GetGenericTypeDefinition()
                Return (def Is GetType(StringDictionary(Of )) OrElse def Is GetType(Dictionary(Of ,)) OrElse def Is GetType(KeyValuePair(Of ,))) _
                    AndAlso t.GetGenericArguments().All(AddressOf IsAllowed)
            End If
            Return t.IsPrimitive OrElse t.IsEnum OrElse t Is GetType(Object) OrElse t Is GetType(String) OrElse t Is GetType(Decimal) _
                OrElse t Is GetType(Date) OrElse t Is GetType(DBNull) OrElse GetType(StringComparer).IsAssignableFrom(t) _
                OrElse t.Assembly Is GetType(Drawing.Font).Assembly
        End Function
    End Class
End Class
