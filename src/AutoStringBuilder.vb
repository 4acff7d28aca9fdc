Imports System.Text

''' <summary>
''' A string variable that keeps its text in a StringBuilder, for strings built by concatenation in a loop:
''' s = s &amp; x appends x to s's Buffer in place instead of copying the whole string each time.
''' It converts to and from String wherever a String is expected.
''' </summary>
Public Class AutoStringBuilder

    Public ReadOnly Buffer As New StringBuilder()

    Public Sub New()
    End Sub

    Public Sub New(ByVal value As String)
        Buffer.Append(value)
    End Sub

    Public Overrides Function ToString() As String
        Return Buffer.ToString()
    End Function

    Public Shared Widening Operator CType(ByVal value As String) As AutoStringBuilder
        Return New AutoStringBuilder(value)
    End Operator

    Public Shared Widening Operator CType(ByVal value As AutoStringBuilder) As String
        Return If(value Is Nothing, "", value.ToString())
    End Operator

    ' Appends to the left operand and returns it, so that s = s & x costs only the new text (x & y changes x).
    Public Shared Operator &(ByVal left As AutoStringBuilder, ByVal right As Object) As AutoStringBuilder
        If left Is Nothing Then left = New AutoStringBuilder()
        If TypeOf right Is AutoStringBuilder Then left.Buffer.Append(right.ToString()) Else left.Buffer.Append(CStr(right))
        Return left
    End Operator

End Class
