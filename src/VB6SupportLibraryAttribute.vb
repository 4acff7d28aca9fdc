''' <summary>
''' Identifies the component as an Assembly
''' </summary>
<AttributeUsage(System.AttributeTargets.Assembly)> _
Public Class VB6SupportLibraryAttribute
    Inherits Attribute
    Private ReadOnly _designTimeOnly As Boolean
    ''' <summary>
    ''' Starts empty so the flag-only constructors expose "" rather than Nothing.
    ''' </summary>
    Private ReadOnly _rootNamespace As String = ""

    ''' <summary>
    ''' Default constructor.
    ''' </summary>
    Public Sub New()
        Me.New(False)
    End Sub

    ''' <summary>
    ''' Default constructor with flag for design-time use.
    ''' </summary>
    Public Sub New(designTimeOnly As Boolean)
        _designTimeOnly = designTimeOnly
    End Sub

    Public Sub New(rootNamespace As String)
        ' Chains first so the design-time flag stays False; no constructor takes both a root
        ' namespace and the flag.
        Me.New(False)
        _rootNamespace = VBLibrary.Functions.FixNullString(rootNamespace)
    End Sub

    ''' <summary>
    ''' Settable, unlike the other values, so it can be supplied as a named argument in the
    ''' attribute declaration.
    ''' </summary>
    Private _description As String = ""
    ''' <summary>
    ''' Provides the File Description.
    ''' </summary>
    Public Property Description() As String
        Get
            Return _description
        End Get
        Set(ByVal value As String)
            _description = VBLibrary.Functions.FixNullString(value)
        End Set
    End Property
    ''' <summary>
    ''' Whether the Assembly is for design-time use.
    ''' </summary>
    Public ReadOnly Property DesignTimeOnly As Boolean
        Get
            Return _designTimeOnly
        End Get
    End Property

    Public ReadOnly Property RootNamespace As String
        Get
            Return _rootNamespace
        End Get
    End Property

End Class
