''' <summary>
''' Tags a property with a VB6BinaryFormat and two integer offsets that are set once in the
''' constructor and read back unchanged through read-only properties.
''' </summary>
<AttributeUsage(AttributeTargets.Property)> _
Public Class VB6BinaryPropertyAttribute
    Inherits Attribute

    Private ReadOnly _binaryFormat As VB6BinaryFormat
    Private ReadOnly _dataOffset As Integer
    Private ReadOnly _lengthOffset As Integer

    ''' <summary>
    ''' An omitted offset is stored as -1. The attribute only keeps the values and never checks
    ''' them.
    ''' </summary>
    Public Sub New( _
            ByVal binaryFormat As VB6BinaryFormat, _
            Optional ByVal lengthOffset As Integer = -1, _
            Optional ByVal dataOffset As Integer = -1)

        _binaryFormat = binaryFormat
        ' Positional arguments go format, length offset, data offset, so a call with two arguments
        ' sets only the length offset and leaves the data offset at -1.
        _lengthOffset = lengthOffset
        _dataOffset = dataOffset

    End Sub

    Public ReadOnly Property BinaryFormat() As VB6BinaryFormat
        Get
            Return _binaryFormat
        End Get
    End Property

    Public ReadOnly Property DataOffset() As Integer
        Get
            ' This is -1 unless a third constructor argument was given.
            Return _dataOffset
        End Get
    End Property

    Public ReadOnly Property LengthOffset() As Integer
        Get
            Return _lengthOffset
        End Get
    End Property

End Class
