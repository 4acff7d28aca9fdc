''' <summary>
''' Preserves meta-data information about VB6 code found in the library.
''' </summary>
''' <remarks>
''' This class is an internal class... DO NOT DELETE IT even if you see no reference
''' to it in your Solution! Changes made to this class will be overwritten when
''' migration is performed.
'''</remarks>
<AttributeUsage(AttributeTargets.All)> _
<System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Performance", "CA1813:AvoidUnsealedAttributes")> _
Public Class VB6AnnotationAttribute
    Inherits Attribute

    ''' <summary>
    ''' Only three members get explicit starting values here. Every other property keeps the .NET
    ''' default for its type, as the comment beside each field records.
    ''' </summary>
    Public Sub New()
        ' Set default values
        Me.ResDataOffset = -1
        ' Like ResDataOffset, this starts at -1 rather than 0, so an offset of zero stays distinct
        ' from one that was never assigned.
        Me.ResLengthOffset = -1
        ' ScalarParams starts as a zero-length String instead of Nothing, so a fresh attribute
        ' never returns Nothing here unless a caller assigns it.
        Me.ScalarParams = ""
    End Sub

    ''' <summary>
    ''' Each property below is a plain get/set pair over its backing field with no validation, so
    ''' any value given in attribute syntax is stored as is.
    ''' </summary>
    Private _ControlRef As [Boolean]
    ' False
    Public Property ControlRef() As [Boolean]
        Get
            Return Me._ControlRef
        End Get
        Set(ByVal Value As [Boolean])
            Me._ControlRef = Value
        End Set
    End Property

    Private _GeneratedOverload As [Boolean]
    ' False
    Public Property GeneratedOverload() As [Boolean]
        Get
            Return Me._GeneratedOverload
        End Get
        Set(ByVal Value As [Boolean])
            Me._GeneratedOverload = Value
        End Set
    End Property

    Private _GlobalClass As [Boolean]
    ' False
    Public Property GlobalClass() As [Boolean]
        Get
            Return Me._GlobalClass
        End Get
        Set(ByVal Value As [Boolean])
            Me._GlobalClass = Value
        End Set
    End Property

    Private _GraphicMethod As [Boolean]
    ' False
    Public Property GraphicMethod() As [Boolean]
        Get
            Return Me._GraphicMethod
        End Get
        Set(ByVal Value As [Boolean])
            Me._GraphicMethod = Value
        End Set
    End Property

    Private _ParamDefaultValues() As Object
    ' Nothing
    Public Property ParamDefaultValues() As Object()
        Get
            ' The getter hands back the stored array itself, so changes a caller makes to its
            ' elements show up in the attribute.
            Return Me._ParamDefaultValues
        End Get
        Set(ByVal Value As Object())
            Me._ParamDefaultValues = Value
        End Set
    End Property

    Private _ResDataOffset As Integer
    ' -1
    Public Property ResDataOffset() As Integer
        Get
            Return Me._ResDataOffset
        End Get
        Set(ByVal Value As Integer)
            Me._ResDataOffset = Value
        End Set
    End Property

    Private _ResFormat As VB6ResFormat
    ' vb6ResFormat.None
    Public Property ResFormat() As VB6ResFormat
        Get
            Return Me._ResFormat
        End Get
        Set(ByVal Value As VB6ResFormat)
            Me._ResFormat = Value
        End Set
    End Property

    Private _ResLengthOffset As Integer
    ' -1
    Public Property ResLengthOffset() As Integer
        Get
            Return Me._ResLengthOffset
        End Get
        Set(ByVal Value As Integer)
            Me._ResLengthOffset = Value
        End Set
    End Property

    Private _ScalarParams As [String]
    ' ""
    Public Property ScalarParams() As [String]
        Get
            Return Me._ScalarParams
        End Get
        Set(ByVal Value As [String])
            Me._ScalarParams = Value
        End Set
    End Property

    Private _UseClassSuffix As [Boolean]
    ' False
    Public Property UseClassSuffix() As [Boolean]
        Get
            Return Me._UseClassSuffix
        End Get
        Set(ByVal Value As [Boolean])
            Me._UseClassSuffix = Value
        End Set
    End Property

    ''' <summary>
    ''' Set through named-argument attribute syntax, as in
    ''' WarningID:=VB6WarningID.AmbientProperties_Palette on the ambient property wrappers.
    ''' </summary>
    Private _WarningID As VB6WarningID
    ' VB6WarningID.None
    Public Property WarningID() As VB6WarningID
        Get
            Return Me._WarningID
        End Get
        Set(ByVal Value As VB6WarningID)
            Me._WarningID = Value
        End Set
    End Property
End Class
