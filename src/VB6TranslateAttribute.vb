' Attribute carrying translation metadata for a class, structure, method, property or field. The
' member name and warning ID are fixed when the attribute is applied. Argument order, constant
' value, enum mapping type, null support and the suppressed conversions are optional named
' properties.
Option Strict On
Option Explicit On

<AttributeUsage(AttributeTargets.Class _
                Or AttributeTargets.Struct _
                Or AttributeTargets.Method _
                Or AttributeTargets.Property _
                Or AttributeTargets.Field)>
Public Class VB6TranslateAttribute
    Inherits Attribute

    ''' <summary>
    ''' When warningID is omitted it defaults to VB6WarningID.None.
    ''' </summary>
    Public Sub New(ByVal memberName As String, Optional ByVal warningID As VB6WarningID = VB6WarningID.None)
        _memberName = memberName
        _warningID = warningID
    End Sub

    ''' <summary>
    ''' This property and the two Suppress properties default to an empty string rather than
    ''' Nothing, so readers can test for emptiness without a null check.
    ''' </summary>
    Public Property ArgumentOrder As String = ""

    Public Property ConstantValue As Object
        Get
            Return _ConstantValue
        End Get
        Set(ByVal value As Object)
            _ConstantValue = value
        End Set
    End Property
    Private _ConstantValue As Object
    Public Property EnumMappingType As Type
    ''' <summary>
    ''' This field is read-only, so it is set only by the constructor and cannot be given as a named
    ''' argument.
    ''' </summary>
    Private ReadOnly _memberName As String
    Public ReadOnly Property MemberName As String
        Get
            Return _memberName
        End Get
    End Property
    Public Property SupportsNull As Boolean
    Public Property SuppressDefaultMemberConversion() As String = ""
    Public Property SuppressTypeConversion() As String = ""

    Private ReadOnly _warningID As VB6WarningID
    Public ReadOnly Property WarningID As VB6WarningID
        Get
            Return _warningID
        End Get
    End Property
End Class
