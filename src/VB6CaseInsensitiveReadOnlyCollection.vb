''' <summary>
''' Base class for read-only collections whose Keys dictionary matches string keys regardless of
''' case. The comparer treats two strings as equal when a case-ignoring compare returns zero. It
''' hashes the upper-cased string, and Nothing hashes to 0.
''' </summary>
Public MustInherit Class VB6CaseInsensitiveReadOnlyCollection(Of T)
    Inherits VB6ReadOnlyCollection(Of T)

    Protected Sub New()

        Keys = New Dictionary(Of String, T)(New InsensitiveStringComparer)

    End Sub

    Friend Class InsensitiveStringComparer
        Implements IEqualityComparer(Of String)

        Public Overloads Function Equals(ByVal x As String, ByVal y As String) As Boolean Implements IEqualityComparer(Of String).Equals

            Return String.Compare(x, y, True) = 0

        End Function

        Public Overloads Function GetHashCode(ByVal obj As String) As Integer Implements IEqualityComparer(Of String).GetHashCode

            Return If(obj Is Nothing, 0, obj.ToUpper.GetHashCode)

        End Function

    End Class

End Class
