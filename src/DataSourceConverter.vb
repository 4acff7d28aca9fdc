' Converts a data-source property between the object and its display name, using the components in
' the designer container that implement IVB6DataSource. FillCandidates rebuilds a case-insensitive
' name table on each call. ConvertFrom looks a name up in that table, and ConvertTo scans it in
' reverse to find the name for an object.
Imports System.Collections.Specialized
Imports System.ComponentModel
Imports System.Globalization

Public Class DataSourceConverter
    Inherits TypeConverter
    Public Overrides Function CanConvertFrom(ByVal context As ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
        Return sourceType Is GetType(String) OrElse MyBase.CanConvertFrom(context, sourceType)
    End Function

    Public Overrides Function ConvertFrom(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object) As Object
        If TypeOf value Is String Then
            ' Returns Nothing when there is no container or no candidate with that name; matching
            ' ignores case, so "data1" finds "Data1".
            Return FindCandidate(context, CStr(value))
        Else
            Return MyBase.ConvertFrom(context, culture, value)
        End If
    End Function

    Public Overrides Function ConvertTo(ByVal context As ITypeDescriptorContext, ByVal culture As CultureInfo, ByVal value As Object, ByVal destinationType As System.Type) As Object
        If destinationType Is GetType(String) AndAlso FillCandidates(context) Then
            Dim e As IDictionaryEnumerator = _candidates.GetEnumerator()
            While e.MoveNext()
                If e.Value.Equals(value) Then
                    Return e.Key
                End If
            End While
        End If
        ' Reached when the value is not among the candidates or the target type is not String.
        Return MyBase.ConvertTo(context, culture, value, destinationType)
    End Function

    Private _candidates As Hashtable
    Private Function FillCandidates(ByVal context As ITypeDescriptorContext) As Boolean
        If context Is Nothing OrElse context.Container Is Nothing Then Return False
        If _candidates Is Nothing Then
            _candidates = (CollectionsUtil.CreateCaseInsensitiveHashtable)
        Else
            _candidates.Clear()
        End If

        For Each obj As Component In context.Container.Components
            Dim ds As IVB6DataSource = TryCast(obj, IVB6DataSource)

            If ds IsNot Nothing Then
                ' Keeps the text before the space that precedes the bracket: for "Data1
                ' [Something]" the bracket is at index 6, so the first 5 characters give "Data1".
                Dim name As String = obj.ToString().Substring(0,
                    obj.ToString().IndexOf("["c) - 1)
                _candidates(name) = obj
            End If
        Next

        Return True
    End Function

    Private Function FindCandidate(ByVal context As ITypeDescriptorContext, ByVal toFind As String) As Object
        If Not FillCandidates(context) Then Return Nothing
        Return _candidates(toFind)
    End Function
End Class
