' Provides two shared sentinel values that stand for a database null while still converting like
' an empty text or a zero number. Numeric reports TypeCode.Int32 and Text reports TypeCode.String.
' Every numeric, boolean, char and date conversion returns that type's default, and both string
' conversions return an empty string. The Value setters of the field, parameter and property
' wrappers recognise these two instances by reference and write DBNull.Value in their place.
Imports System.Runtime.Serialization

Friend NotInheritable Class DAONull
    Implements ISerializable
    Implements IConvertible

    ''' <summary>
    ''' Private, so the two shared fields below are the only instances built; callers compare
    ''' against them by reference.
    ''' </summary>
    Private Sub New(code As TypeCode)
        Me._code = code
    End Sub

    ''' <summary>
    ''' Numeric and Text differ only in the type code they report; DAOField.Value picks between them
    ''' by the field's data type.
    ''' </summary>
    Public Shared ReadOnly Numeric As New DAONull(TypeCode.Int32)
    Public Shared ReadOnly Text As New DAONull(TypeCode.String)
    ''' <summary>
    ''' The constructor that deserialization would call always throws NotSupportedException, so no
    ''' DAONull is rebuilt through this class from serialized data.
    ''' </summary>
    Private Sub New(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext)
        Throw New NotSupportedException
    End Sub

    ''' <summary>
    ''' Writes the same three fixed entries for both instances and never reads _code, so the two
    ''' sentinels serialize identically.
    ''' </summary>
    Public Sub GetObjectData(info As System.Runtime.Serialization.SerializationInfo, context As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        info.AddValue("Data", Nothing, GetType(String))
        info.AddValue("UnityType", 2)
        info.AddValue("AssemblyName", System.String.Empty)
    End Sub
    Private ReadOnly _code As TypeCode

    ''' <summary>
    ''' Lets IConvertible-based code treat Numeric as an Int32 and Text as a String.
    ''' </summary>
    Public Function GetTypeCode() As System.TypeCode Implements System.IConvertible.GetTypeCode
        Return _code
    End Function
    Public Function ToBoolean(provider As System.IFormatProvider) As Boolean Implements System.IConvertible.ToBoolean
        ' Nothing here becomes False, the Boolean default.
        Return Nothing
    End Function

    ''' <summary>
    ''' The Friend members return each type's default, zero here. The private methods below are the
    ''' IConvertible implementations and only forward to them, so code outside the assembly reaches
    ''' these conversions through the interface alone.
    ''' </summary>
    Friend Function ToByte(provider As System.IFormatProvider) As Byte
        Return Nothing
    End Function
    Private Function System_IConvertible_ToByte(provider As System.IFormatProvider) As Byte Implements System.IConvertible.ToByte
        Return ToByte(provider)
    End Function

    Friend Function ToChar(provider As System.IFormatProvider) As Char
        Return Nothing
    End Function
    Private Function System_IConvertible_ToChar(provider As System.IFormatProvider) As Char Implements System.IConvertible.ToChar
        Return ToChar(provider)
    End Function

    ''' <summary>
    ''' Nothing converts to the Date default, DateTime.MinValue.
    ''' </summary>
    Friend Function ToDateTime(provider As System.IFormatProvider) As Date
        Return Nothing
    End Function
    Private Function System_IConvertible_ToDateTime(provider As System.IFormatProvider) As Date Implements System.IConvertible.ToDateTime
        Return ToDateTime(provider)
    End Function

    Friend Function ToDecimal(provider As System.IFormatProvider) As Decimal
        Return Nothing
    End Function
    Private Function System_IConvertible_ToDecimal(provider As System.IFormatProvider) As Decimal Implements System.IConvertible.ToDecimal
        Return ToDecimal(provider)
    End Function

    Friend Function ToDouble(provider As System.IFormatProvider) As Double
        Return Nothing
    End Function
    Private Function System_IConvertible_ToDouble(provider As System.IFormatProvider) As Double Implements System.IConvertible.ToDouble
        Return ToDouble(provider)
    End Function

    Public Function ToInt16(provider As System.IFormatProvider) As Short Implements System.IConvertible.ToInt16
        Return Nothing
    End Function

    Friend Function ToInt32(provider As System.IFormatProvider) As Integer
        Return Nothing
    End Function
    Private Function System_IConvertible_ToInt32(provider As System.IFormatProvider) As Integer Implements System.IConvertible.ToInt32
        Return ToInt32(provider)
    End Function

    Friend Function ToInt64(provider As System.IFormatProvider) As Long
        Return Nothing
    End Function
    Private Function System_IConvertible_ToInt64(provider As System.IFormatProvider) As Long Implements System.IConvertible.ToInt64
        Return ToInt64(provider)
    End Function

    Friend Function ToSByte(provider As System.IFormatProvider) As SByte
        Return Nothing
    End Function
    Private Function System_IConvertible_ToSByte(provider As System.IFormatProvider) As SByte Implements System.IConvertible.ToSByte
        Return ToSByte(provider)
    End Function

    Friend Function ToSingle(provider As System.IFormatProvider) As Single
        Return Nothing
    End Function
    Private Function System_IConvertible_ToSingle(provider As System.IFormatProvider) As Single Implements System.IConvertible.ToSingle
        Return ToSingle(provider)
    End Function

    ''' <summary>
    ''' Both ToString overloads return an empty string, so either sentinel displays as blank text.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return System.String.Empty
    End Function
    Public Overloads Function ToString(provider As System.IFormatProvider) As String Implements System.IConvertible.ToString
        Return System.String.Empty
    End Function

    Friend Function ToType(conversionType As System.Type, provider As System.IFormatProvider) As Object
        ' Asking for DBNull gives back the real DBNull.Value. Any other target type gets whatever
        ' Convert.ChangeType produces from an empty string; for String that is an empty string.
        If conversionType Is GetType(System.DBNull) Then
            Return System.DBNull.Value
        Else
            Return System.Convert.ChangeType(System.String.Empty, conversionType)
        End If
    End Function
    Private Function System_IConvertible_ToType(conversionType As System.Type, provider As System.IFormatProvider) As Object Implements System.IConvertible.ToType
        Return ToType(conversionType, provider)
    End Function

    Friend Function ToUInt16(provider As System.IFormatProvider) As UInt16
        Return Nothing
    End Function
    Private Function System_IConvertible_ToUInt16(provider As System.IFormatProvider) As UInt16 Implements System.IConvertible.ToUInt16
        Return ToUInt16(provider)
    End Function

    Friend Function ToUInt32(provider As System.IFormatProvider) As UInt32
        Return Nothing
    End Function
    Private Function System_IConvertible_ToUInt32(provider As System.IFormatProvider) As UInt32 Implements System.IConvertible.ToUInt32
        Return ToUInt32(provider)
    End Function

    Friend Function ToUInt64(provider As System.IFormatProvider) As UInt64
        Return Nothing
    End Function
    Private Function System_IConvertible_ToUInt64(provider As System.IFormatProvider) As UInt64 Implements System.IConvertible.ToUInt64
        Return ToUInt64(provider)
    End Function
End Class
