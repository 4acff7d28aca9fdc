#Disable Warning BC41000
''' <summary>
''' Every value stored or read is cut or padded to the size fixed at construction.
''' </summary>
Public Class VB6FixedString
    Implements IVB6FixedString
    Implements ICloneable

    Private ReadOnly _bufferSize As Integer
    Private _buffer As String

    Public Sub New(size As Integer)
        _bufferSize = size
        _buffer = GetEmptyBuffer(size)

    End Sub

    ''' <summary>Returns a copy of this instance.</summary>
    Public Function Clone() As VB6FixedString
        Dim newInstance As New VB6FixedString(_bufferSize)

        newInstance.Value = Value

        Return newInstance
    End Function

    ''' <summary>
    ''' Returns a copy of this instance.
    ''' </summary>
    Private Function CloneObject() As Object Implements ICloneable.Clone
        Return Clone()
    End Function

    ''' <summary>
    ''' Buffer utilizado para controlar tamanho da string
    ''' </summary>
    Public Shared Function GetEmptyBuffer(size As Integer) As String
        Return New String(vbNullChar, size)
    End Function

    ''' <summary>
    ''' Cria uma string terminada em Null para ser passada como argumento em API
    ''' </summary>
    Public Shared Function MakeAsciiZ(value As String, size As Integer) As String
        Return Truncate(Functions.FixNullString(value).TrimEnd(), size, vbNullChar)
    End Function

    ''' <summary>
    ''' Converts an instance into a VB6Variant.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal obj As VB6FixedString) As VB6Variant
        Return VB6Variant.ConvertFromType(obj)
    End Operator

    ''' <summary>
    ''' Converts an instance into a String.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal string1 As VB6FixedString) As String
        Return string1.Value
    End Operator


    ''' <summary>
    ''' Converts a VB6Variant into an instance;
    ''' </summary>
    Public Shared Widening Operator CType(ByVal var As VB6Variant) As VB6FixedString
        Return VB6Variant.ConvertToType(Of VB6FixedString)(var)
    End Operator


    ''' <summary>
    ''' Returns Value as a String.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Value
    End Function

    ''' <summary>
    ''' Nothing gives size pad characters. Longer strings are cut and shorter ones are padded:
    ''' Truncate("abc", 5) gives "abc" plus two spaces, and Truncate("abcdef", 4) gives "abcd". A
    ''' negative size throws.
    ''' </summary>
    Public Shared Function Truncate(value As String, size As Integer, Optional padChar As Char = " "c) As String
        If value Is Nothing Then
            Return New String(padChar, size)
        Else
            Return If(value.Length > size, value.Remove(size), value.PadRight(size, padChar))
        End If
    End Function

    <System.Runtime.InteropServices.DispId(0)>
    Public Property Value As String Implements IVB6FixedString.Value
        Get
            ' A new buffer holds only null characters. Value pads assigned text with spaces, while
            ' ValueAsciiZ pads with null characters.
            Return Truncate(_buffer, _bufferSize, vbNullChar)
        End Get
        Set(value As String)
            _buffer = Truncate(value, _bufferSize, " "c)
        End Set
    End Property

    Public Property ValueAsciiZ As String
        Get
            ' TrimEnd removes trailing spaces but not null characters. With size 6, a buffer of
            ' "ab" plus four spaces reads as "ab" plus four null characters.
            Return Truncate(_buffer.TrimEnd(), _bufferSize, vbNullChar)
        End Get
        Set(value As String)
            _buffer = Truncate(value, _bufferSize, vbNullChar)
        End Set
    End Property


End Class
#Enable Warning BC41000
